/*
 * Configures sunroom lines by turning a line item master into a room of wall window groups,
 * letting the user or global-change logic change it, and converting the room back into a line item
 * master. New lines pass through a room-questions form, wall building and the room editor. Edits,
 * lead times, BOM generation, copies, global changes and product-knowledge updates all start by
 * converting the stored line into an ARoom. The string overloads deserialize their parameters,
 * call the object overloads and write the serialization back. The data access this class
 * initializes is flagged as belonging to the sunroom configurator.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Xml;
using System.Runtime.InteropServices;
using WeltaRia.RoomConfigurator;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia.Data;
using WeltaRia.DECGraphic;
using WeltaRia.CommonQAManagement;

namespace WeltaRia
{
    public class SunRoomConfigurator : WindowAndDoorConfigurator
    {
        /// <summary>
        /// Holds the line last passed to LoadLineItemMaster; a null argument leaves it unchanged.
        /// </summary>
        clsLineItemMaster m_oCurrentLIM;
        /// <summary>
        /// Builds data access through the base configurator, then sets InSunRoomConfigurator on the
        /// returned instance before handing it back.
        /// </summary>
        protected override IAppDataAccess InitializeSingleDataAccess(DataAccessModes desiredMode, Brand brand, BrandDataAccessInitialization brandSetup, List<BrandDataAccessInitialization> referenceBrandSetupList, ParadigmPlusAppConfig appConfig)
        {
            IAppDataAccess DataAccess1 = base.InitializeSingleDataAccess(desiredMode, brand, brandSetup, referenceBrandSetupList, appConfig);
            DataAccess1.InSunRoomConfigurator = true;
            return DataAccess1;
        }

        /// <summary>
        /// Multi-select is turned off, so a sunroom new-line request yields at most one line. The
        /// list is replaced with a fresh one that holds the single created line, or stays empty
        /// when creation fails or is cancelled.
        /// </summary>
        public override bool NewLineItemMasterMulti(ConfiguratorLineItemMasterParams Params)
        {
            AllowMultiSelect = false;
            Params.LineItemMasterList = new LineItemMasterList();
            bool madeLIM = NewLineItemMasterSingle(Params);
            if (madeLIM)
            {
                Params.LineItemMasterList.Add(Params.LineItemMaster);
            }

            return madeLIM;
        }
        /// <summary>
        /// Takes a new room through two dialogs: the new-room form, skipped when it reports
        /// NoUINeeded, and then, once the library has built the walls, the room editor. Only an OK
        /// from the editor converts the room into the line item master and sets a Normal return
        /// code. Any cancel, or a false from wall building, leaves the incoming LIM in Params and
        /// returns false.
        /// </summary>
        public override bool NewLineItemMasterSingle(ConfiguratorLineItemMasterParams Params)
        {

            Cursor.Current = Cursors.WaitCursor;
            clsLineItemMaster LIM = Params.LineItemMaster;
            MIREVELLibrary library = (MIREVELLibrary )oDA.GetLibrary();



            // The room comes from data access and takes the line's number as its base number
            // before the library's pre-question hook runs.
            ARoom r = (ARoom)oDA.GetRoom();

            r.BaseNumber = LIM.Number;

            // The wait cursor is cleared before each dialog and set again for the work that
            // follows it.
            Cursor.Current = Cursors.Default;
            library.BeforeRoomQuestionsDisplayed(r);
            WeltaRia.RoomConfigurator.FormNewRoom ofrmNew = new WeltaRia.RoomConfigurator.FormNewRoom(r, this.NumericDisplayParameters, this.iconAppIcon);
            // NoUINeeded is checked first, so ShowDialog is never called when the form has nothing
            // to ask.
            if (ofrmNew.NoUINeeded || ofrmNew.ShowDialog() == DialogResult.OK)
            {
                Cursor.Current = Cursors.WaitCursor;
                if (library.BuildRoomWalls(r)) 
                {
                    WeltaRia.RoomConfigurator.FormRoomEditor ofrmRe = new WeltaRia.RoomConfigurator.FormRoomEditor(r, this.m_iToken, this.m_sToken, this.NumericDisplayParameters, this.ConfigAppObject, ClientInfoNoDomain, this.m_oAppConfigCP, this.m_oQuote, LIM, this.ApplicationObject, this.ProgrammingPoints, iconAppIcon, this.bDebug, UserObjNoDomain, pkversionnum, this.bReadOnly, base.GetConfiguratorVersion());
                    Cursor.Current = Cursors.Default;
                    if (ofrmRe.ShowDialog() == DialogResult.OK)
                    {
                        Cursor.Current = Cursors.WaitCursor;
                        // The configurator version and m_iNextMinorLineNumber feed the new-line
                        // conversion, and its result replaces LIM so that it is what Params
                        // carries back.
                        LIM = GetConvertor().ConvertRoomToLIMForNewLine(LIM, r, base.KeepOverRidePricing, this.KeepOverriddenCustomerPricing, base.GetConfiguratorVersion(), this.m_iNextMinorLineNumber,true, m_oAppConfigCP);
                        Cursor.Current = Cursors.Default;
                        this.m_iReturnCode = ConfiguratorReturnCode.Normal;
                    }
                    else
                    {
                        this.m_iReturnCode = ConfiguratorReturnCode.Cancel;
                    }

                    ofrmRe.Dispose();

                }
                else
                {
                    // A false from BuildRoomWalls shows a message and cancels without opening the
                    // editor.
                    MessageBox.Show(Strings.NoWallsWereCreatedForTheRoom, Strings.RoomConfiguratorNotLoaded);
                    this.m_iReturnCode = ConfiguratorReturnCode.Cancel;
                }

            }
            else
            {
                this.m_iReturnCode = ConfiguratorReturnCode.Cancel;
            }
            // The walls and the room are disposed on every path through the dialogs, including
            // cancel, after the result has been taken out of the room.
            foreach (AWindowGroup wg in r.Walls)
            {
                wg.Dispose();
            }
            r.Dispose();
            Params.LineItemMaster = LIM;

            // The return value follows the stored return code, so a caller can also read
            // m_iReturnCode to tell Cancel from Normal.
            return this.m_iReturnCode == ConfiguratorReturnCode.Normal;
        }

        /// <summary>
        /// Rebuilds the room from the existing line in edit context, shows the room editor and, on
        /// OK, converts the room back with groupings generated. Params.LineItemMaster is replaced
        /// only in that case. Missing windowset, missing series and filtered windowset exceptions
        /// are shown to the user and turn into a false result. Other exceptions pass to the caller,
        /// and the cursor is reset in finally either way.
        /// </summary>
        public override bool EditLineItemMaster(ConfiguratorLineItemMasterParams Params)
        {
            Cursor.Current = Cursors.WaitCursor;
            bool LIMChanged = false;
            try
            {
                clsLineItemMaster LIM = Params.LineItemMaster;

                ARoom r = ConvertExistingLIMToRoom(LIM, false);
                WeltaRia.RoomConfigurator.FormRoomEditor ofrmRe = new WeltaRia.RoomConfigurator.FormRoomEditor(r, this.m_iToken, this.m_sToken, this.NumericDisplayParameters, this.ConfigAppObject, ClientInfoNoDomain, this.m_oAppConfigCP, this.m_oQuote, LIM, this.ApplicationObject, this.ProgrammingPoints, iconAppIcon, this.bDebug, UserObjNoDomain, pkversionnum, this.bReadOnly, base.GetConfiguratorVersion());
                Cursor.Current = Cursors.Default;
                if (ofrmRe.ShowDialog() == DialogResult.OK)
                {
                    Cursor.Current = Cursors.WaitCursor;
                    // Flags in order: generate groupings, no special BOM, no combined
                    // update-and-change, not for BOM generation.
                    clsLineItemMaster LIM2 = ConvertRoomToLIMForExistingLine(LIM, r, true, false, false, false);                    
                    LIM = LIM2;
                    Params.LineItemMaster = LIM2;
                    LIMChanged = true;
                    Cursor.Current = Cursors.Default;
                }
                ofrmRe.Dispose();
                foreach (AWindowGroup wg in r.Walls)
                {
                    wg.Dispose();
                }
                r.Dispose();
            }
            catch (MissingWindowsetException ex)
            {
                LIMChanged = false;
                ZALDETIABox.Show(ex.Message, Strings.EditLine, MessageBoxButtons.OK, SystemIcons.Error);
            }
            catch (MissingSeriesException ex1)
            {
                LIMChanged = false;
                ZALDETIABox.Show(ex1.Message, Strings.EditLine, MessageBoxButtons.OK, SystemIcons.Error);
            }
            catch (FilteredWindowsetException ex3)
            {
                LIMChanged = false;
                ZALDETIABox.Show(ex3.Message, Strings.EditLine, MessageBoxButtons.OK, SystemIcons.Error);
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
            return LIMChanged;
        }

        /// <summary>
        /// Builds a small XML fragment with the room's lead times. The library's sunroom lead-time
        /// routine is asked first. If it returns false, the lead time becomes the largest LeadTime
        /// among the walls, and the part lead time keeps whatever value the call left in it.
        /// </summary>
        public override string GetLeadTime(clsLineItemMaster lom)
        {
            ARoom r = ConvertExistingLIMToRoom(lom, false);
            int nLeadTime = 0, nPartTime = 0;
            if (!((MIREVELLibrary)oDA.GetLibrary()).GetSunroomConfigurationLeadTimes(r, ref nLeadTime, ref nPartTime))
            {
                nLeadTime = 0;
                // For walls with lead times 5, 12 and 8, this loop leaves nLeadTime at 12; a room
                // with no walls gives 0.
                foreach (AWindowGroup wg in r.Walls)
                {
                    if (wg.LeadTime > nLeadTime)
                    {
                        nLeadTime = wg.LeadTime;
                    }
                }
            }

            Guid LIMID = r.ID;

            // The LeadTime root is only a parent. The method returns the outer XML of its first
            // child, giving a shape like <leadtime version="1.0"><LI ID="room id" LT="12" PLT="0"
            // /></leadtime>.
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml("<LeadTime></LeadTime>");
            XmlNode oNode = XMLDoc.DocumentElement;

            XmlNode oLeadTimeNode = XMLDoc.CreateNode(XmlNodeType.Element, "leadtime", "");
            XmlAttribute oAttrib = XMLDoc.CreateAttribute("version");
            oAttrib.Value = "1.0";
            oLeadTimeNode.Attributes.Append(oAttrib);

            XmlNode oLINode = XMLDoc.CreateNode(XmlNodeType.Element, "LI", "");
            oAttrib = XMLDoc.CreateAttribute("ID");
            oAttrib.Value = LIMID.ToString();
            oLINode.Attributes.Append(oAttrib);

            oAttrib = XMLDoc.CreateAttribute("LT");
            oAttrib.Value = nLeadTime.ToString();
            oLINode.Attributes.Append(oAttrib);

            oAttrib = XMLDoc.CreateAttribute("PLT");
            oAttrib.Value = nPartTime.ToString();
            oLINode.Attributes.Append(oAttrib);

            oLeadTimeNode.AppendChild(oLINode);
            oNode.AppendChild(oLeadTimeNode);
            oNode = oNode.FirstChild;

            return oNode.OuterXml;
        }

        /// <summary>
        /// Converts the copied line into a room using copy-specific conversion parameters, then
        /// back into a line with groupings and special BOM generated. A null room or any exception
        /// gives false. On an exception, a message is kept in m_sReturnCodeSupplement and the full
        /// exception text goes to copyParams.ErrorMessage.
        /// </summary>
        public override bool UpdateLineItemMasterForCopy(CallConfiguratorCopyParams copyParams)
        {
            bool retVal = true;
            clsLineItemMaster LIM = copyParams.LineItemMaster;
            var convertor = GetConvertor();

            try
            {            
                ARoom oRoom = convertor.ConvertLIMToRoom(LIM, GetConverionParametersForUpdateCopy(copyParams));
                if (oRoom != null)
                {
                    // The converted line is assigned back to copyParams.LineItemMaster.
                    copyParams.LineItemMaster = ConvertRoomToLIMForExistingLine(LIM, oRoom, true, true, false, false);
                }
                else
                {
                    retVal = false;
                }
            }
            catch (Exception ex)
            {
                m_sReturnCodeSupplement = ex.Message;
                m_sReturnCodeSupplement = ConfiguratorUtilities.FindMessageIgnoringTargetInvocations(ex);
                if (copyParams != null)
                {
                    copyParams.ErrorMessage = ex.ToString();
                }
                retVal = false;
            }

            return retVal;
        }
        /// <summary>
        /// Refreshes the line through GenerateBOMXml, discarding the XML and replacing oLIM with
        /// the updated line. The return value comes from the UseMultiLevelBom setting rather than
        /// from the generation itself.
        /// </summary>
        public override bool GenerateBOM(ref clsLineItemMaster oLIM)
        {
            clsLineItemMaster NewLOM = null;
            GenerateBOMXml(oLIM, out NewLOM);
            oLIM = NewLOM;
            return oDA.ParadigmPlusAppConfig.UseMultiLevelBom;            
        }

        /// <summary>
        /// The string overloads share one pattern: load the serialized parameters into a fresh
        /// object, call the object overload, then write that object's serialization back to the ref
        /// argument.
        /// </summary>
        public override bool NewLineItemMasterSingle(ref string sParams)
        {
            ConfiguratorLineItemMasterParams Params = new ConfiguratorLineItemMasterParams();
            Params.LoadSerialization(sParams);
            bool retCode = NewLineItemMasterSingle(Params);
            sParams = Params.GetSerialization();
            return retCode;
        }

        public override bool EditLineItemMaster(ref string sParams)
        {
            ConfiguratorLineItemMasterParams Params = new ConfiguratorLineItemMasterParams();
            Params.LoadSerialization(sParams);
            bool retCode = EditLineItemMaster(Params);
            sParams = Params.GetSerialization();
            return retCode;;
        }

        /// <summary>
        /// Deserializes the line and delegates; nothing is written back because the lead time is
        /// the return value.
        /// </summary>
        public override string GetLeadTime(string olom)
        {
            clsLineItemMaster lim = new clsLineItemMaster();
            lim.LoadSerialization(olom);
            return GetLeadTime(lim);
        }

        /// <summary>
        /// Unlike the new and edit wrappers, this one writes the serialization back only on
        /// success, so a failed copy leaves paramsSerialization as it was passed in.
        /// </summary>
        public override bool UpdateLineItemMasterForCopy(ref string paramsSerialization)
        {
            CallConfiguratorCopyParams copyParams = new CallConfiguratorCopyParams();
            copyParams.LoadSerialization(paramsSerialization);
            bool retCode = UpdateLineItemMasterForCopy(copyParams);
            if(retCode) paramsSerialization = copyParams.GetSerialization();
            return retCode;
        }

        /// <summary>
        /// The line is written back only when GenerateBOM returns true and a line came back, so
        /// with UseMultiLevelBom off, sLIM keeps its input.
        /// </summary>
        public override bool GenerateBOM(ref string sLIM)
        {
            clsLineItemMaster lim = new clsLineItemMaster();
            lim.LoadSerialization(sLIM);
            bool retCode = GenerateBOM(ref lim);
            if (retCode && lim != null) sLIM = lim.GetSerialization();
            return retCode;
        }
        /// <summary>
        /// Matches each global change to at most one wall dimension by display name, trimmed and
        /// compared case-insensitively (" height " matches "HEIGHT"), and applies it. Every matched
        /// change is flagged TriedToApplyGlobalChange and, when Results is given, is reported with
        /// the wall name passed as Unit. One failed change sets both wasSuccessful and the return
        /// value to false, but the remaining changes are still tried.
        /// </summary>
        private bool ApplyGlobalChangesToWallDimensions(AWindowGroup windowgroup, GlobalChangeList globalChanges, string Unit, out bool wasSuccessful, out bool madeAnyChanges, GlobalChangesResultInfoList Results)
        {
            bool retVal = true;
            wasSuccessful = true;
            madeAnyChanges = false;
            foreach (GlobalChange gc in globalChanges)
            {
                 foreach (Dimension d in windowgroup.Dimensions)
                {
                    if (d.DisplayName.Trim().ToUpper() == gc.Name.Trim().ToUpper())
                    {
                        GlobalChangeResult resultcode;
                        string unexpectedErrorMessage;
                        // Hard limitations are ignored only when the security check for
                        // AllowHardLimitations passes.
                        if (ApplyGlobalChangeValue(windowgroup, gc, d, ValidateSecurity("AllowHardLimitations"),out resultcode, out unexpectedErrorMessage))
                        {
                            madeAnyChanges = true;
                        }
                        else
                        {
                            wasSuccessful = false;
                            retVal = false;
                        }
                        gc.TriedToApplyGlobalChange = true;
                        if (Results != null)
                        {
                            Results.AddGlobalChangeResult(gc.Name, gc.ReplacementValue, resultcode, unexpectedErrorMessage, Unit, false);
                        }
                        break;
                    }
                }
            }
            return retVal;
        }
        /// <summary>
        /// Applies one replacement value to one dimension of a wall, then checks the result. Free
        /// numeric values are parsed as floats, and selection values are matched to an answer by
        /// trimmed, case-insensitive display name. Text and calculated types are rejected as
        /// unsupported. After the change, any limitation above warning level fails it unless
        /// IgnoreLimitations is set. The dimension is then read back to confirm the value, and on
        /// failure the saved original value is applied again.
        /// </summary>
        protected virtual bool ApplyGlobalChangeValue(AWindowGroup SourceWindowGroup, GlobalChange CurrentGlobalChange, Dimension TargetDimension, bool IgnoreLimitations, out GlobalChangeResult ResultCode, out string UnexpectedErrorMessage)
        {
            bool retVal = true;
            ResultCode = GlobalChangeResult.Success;
            UnexpectedErrorMessage = null;
            object originalValue = null;
            Applicator applicator = new Applicator(SourceWindowGroup);

            try
            {
                switch (TargetDimension.QuestionType)
                {
                    case QuestionTypes.FreeNumeric:
                        originalValue = TargetDimension.Value;
                        // float.Parse uses the current culture, and a non-numeric value throws,
                        // which the catch reports as UnexpectedError.
                        retVal = applicator.ApplyDimensionToWindowGroup(TargetDimension, float.Parse(CurrentGlobalChange.ReplacementValue), SourceWindowGroup, AnsweredBy.ApplicationDefault);
                        break;
                    case QuestionTypes.Text:
                        retVal = false;
                        ResultCode = GlobalChangeResult.UnsupportedQuestionType;
                        break;
                    case QuestionTypes.Selection:
                        {
                            originalValue = TargetDimension.CurrentAnswer;
                            Answer newAnswer = null;
                            foreach (Answer answer in TargetDimension.Answers)
                            {
                                if (answer.DisplayName.Trim().ToUpper() == CurrentGlobalChange.ReplacementValue.Trim().ToUpper())
                                {
                                    newAnswer = answer;
                                    break;
                                }
                            }
                            if (newAnswer != null)
                            {
                                retVal = applicator.ApplyDimensionToWindowGroup(TargetDimension, newAnswer, SourceWindowGroup, AnsweredBy.ApplicationDefault);
                            }
                            else
                            {
                                retVal = false;
                                ResultCode = GlobalChangeResult.AnswerNotFound;
                            }
                        }
                        break;
                    case QuestionTypes.Calculated:
                        retVal = false;
                        ResultCode = GlobalChangeResult.UnsupportedQuestionType;
                        break;
                }

                // Limitations are computed for the whole window group after the change; warnings
                // alone do not fail it.
                ArrayList limitations = SourceWindowGroup.CalcAllLimitations(true, false);
                if (limitations != null && limitations.Count > 0 && !IgnoreLimitations)
                {
                    foreach (Limitations limitation in limitations)
                    {
                        if (limitation.LimitationLevel != LimitationLevels.Warning)
                        {
                            retVal = false;
                            ResultCode = GlobalChangeResult.ViolatesLimitations;
                            break;
                        }
                    }
                }

                // The value is read back and compared with the request. For example, asking for
                // 48.5 and reading back 48 gives ValueNotAccepted, even if the apply call returned
                // true.
                switch (TargetDimension.QuestionType)
                {
                    case QuestionTypes.FreeNumeric:
                        if (TargetDimension.Value != float.Parse(CurrentGlobalChange.ReplacementValue))
                        {
                            retVal = false;
                            ResultCode = GlobalChangeResult.ValueNotAccepted;
                        }
                        break;
                    case QuestionTypes.Selection:
                        if (TargetDimension.CurrentAnswer.DisplayName.Trim().ToUpper() != CurrentGlobalChange.ReplacementValue.Trim().ToUpper())
                        {
                            retVal = false;
                            ResultCode = GlobalChangeResult.ValueNotAccepted;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                retVal = false;
                ResultCode = GlobalChangeResult.UnexpectedError;
                UnexpectedErrorMessage = ex.Message;
            }

            // Rollback runs only when an original value was captured, so text and calculated
            // dimensions, which this method never applies, are left alone. The rollback's own
            // result is ignored, and the code of the first failure is kept.
            if (!retVal && originalValue != null)
            {
                switch (TargetDimension.QuestionType)
                {
                    case QuestionTypes.FreeNumeric:
                        applicator.ApplyDimensionToWindowGroup(TargetDimension, (float)originalValue, SourceWindowGroup, AnsweredBy.ApplicationDefault);
                        break;
                    case QuestionTypes.Selection:
                        applicator.ApplyDimensionToWindowGroup(TargetDimension, (Answer)originalValue, SourceWindowGroup, AnsweredBy.ApplicationDefault);
                        break;
                }
            }
            return retVal;
        }

        /// <summary>
        /// Product changes are refused outright. Otherwise the line becomes a room, and for each
        /// wall, in order, wall dimension changes are applied (only when DoSideEffects is set) and
        /// then window-group changes; the first failure stops the walk. With side effects on,
        /// changes that no wall tried are reported as NotApplied, and the room goes back into
        /// parameters.LIM only if the last step succeeded. A room with no walls leaves foo false,
        /// so the method returns false.
        /// </summary>
        public override bool ApplyGlobalChanges(GlobalChangesParameters parameters)
        {
            if (parameters.IsProductChange)
            {
                parameters.AddResult(GlobalChangeResult.BrandProductChangeInRoomConfigurator);
                return false;
            }

            clsLineItemMaster LIM = parameters.LIM;
            List<Guid> LineIDs = parameters.LineIDs;
            bool foo = false;

            try
            {
                // Each call with true here is paired with a call with false in finally, which runs
                // even when the catch returns.
                ModfifyPkErrorXML(true);
                string pkUpdateErrors = string.Empty;
                Convertor convertor = GetConvertor();                
                var conversionParameters = GetConversionParametersForGlobalChange(parameters);
                ARoom room = convertor.ConvertLIMToRoom(LIM, conversionParameters);
                parameters.PKUpdateMessages = conversionParameters.PKUpdateMessages;
                // When the conversion produced new top-level mull window group IDs, they replace
                // the caller's LineIDs for the window-group step.
                if (conversionParameters.NewTopLevelMullWindowGroupIDs != null )
                {
                    LineIDs = conversionParameters.NewTopLevelMullWindowGroupIDs;
                }
                int wgCount1 = 0;
                foreach (AWindowGroup wg in room.Walls)
                {
                    // wgCount1 pairs each wall with its WallNames entry by position, and that name
                    // labels the results for the wall.
                    string wallName = room.WallNames[wgCount1];
                    wgCount1++;

                    if (parameters.DoSideEffects)
                    {
                        // The outcomes add up across walls: any wall that makes a change sets
                        // MadeAnyChanges, and any failing wall clears WasSuccessful.
                        foo = ApplyGlobalChangesToWallDimensions(wg, parameters.GlobalChanges, wallName, out bool wasSuccessful, out bool madeAnyChanges, parameters.Results);
                        parameters.MadeAnyChanges = parameters.MadeAnyChanges || madeAnyChanges;
                        parameters.WasSuccessful = parameters.WasSuccessful && wasSuccessful;

                        if (!foo)
                        {
                            break;
                        }
                    }

                    AWindowGroup ignore = null;
                    foo = WeltaRia.BusinessLogic.BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowGroup(wg, parameters.UnansweredStopType, parameters.GlobalChanges, parameters.DoSideEffects, LineIDs, false, out bool wasSuccessful1, out bool madeAnyChanges1, parameters.Results, wallName, false, wg.ParadigmPlusAppConfig.ApplyGlobalChangesToInvisibleQandA, ref ignore, AnsweredBy.ApplicationDefault, null, null, null).Success;
                    parameters.MadeAnyChanges = parameters.MadeAnyChanges || madeAnyChanges1;
                    parameters.WasSuccessful = parameters.WasSuccessful && wasSuccessful1;
                    if (!foo)
                    {
                        break;
                    }
                }

                if (parameters.DoSideEffects)
                {
                    // The TriedToApplyGlobalChange flags set during the walk decide which changes
                    // get a NotApplied entry.
                    foreach (GlobalChange gc in parameters.GlobalChanges)
                    {
                        if (!gc.TriedToApplyGlobalChange)
                        {
                            if (parameters.Results != null)
                            {
                                parameters.Results.AddGlobalChangeResult(gc.Name, gc.ReplacementValue, GlobalChangeResult.NotApplied, string.Empty, string.Empty, false);
                            }
                        }
                    }
                }
             
                if (foo && parameters.DoSideEffects)
                {
                    parameters.LIM = ConvertRoomToLIMForExistingLine(LIM, room, true, false, parameters.DoUpdateLinesLogic, false);
                }
            }
            catch(Exception ex)
            {
                // Any exception adds one UnexpectedError result and returns false; WasSuccessful
                // is cleared only when a results list exists.
                if (parameters.Results != null)
                {
                    parameters.Results.AddGlobalChangeResult("", "", GlobalChangeResult.UnexpectedError, "There was a catastrophic error while applying global changes.\r\n\r\n" + ex.Message, null, false);
                    parameters.WasSuccessful = false;
                }
                return false;
            }
            finally
            {
                ModfifyPkErrorXML(false);
            }
            return foo; 
        }

        /// <summary>
        /// Returns only the BOM XML; the updated line produced alongside it is dropped.
        /// </summary>
        public override string GetBOMXml(clsLineItemMaster lom)
        {
            clsLineItemMaster NewLOM = null;
            return GenerateBOMXml(lom, out NewLOM);
        }
        /// <summary>
        /// This is the guts of the method that generates the BOM for the provided line item master
        /// </summary>
        /// <param name="lom"></param>
        /// <returns></returns>
        private string GenerateBOMXml(clsLineItemMaster lom, out clsLineItemMaster NewLOM)
        {
            // The conversion runs in edit context without resetting IDs. The room then gives both
            // the BOM XML and, with the special-BOM and BOM-generation flags set, the updated line
            // returned through NewLOM.
            var convertor = GetConvertor();
            ARoom r = ConvertExistingLIMToRoom(lom, false);
            var bomXml = convertor.GenerateBOMXml(r);
            //If this is a sunroom, and it uses walls with base extensions, it's necessary 
            //to update the LIM, so that the correct Low Wall dimensions are displayed
            NewLOM = ConvertRoomToLIMForExistingLine(lom, r, false, true, false, true);
            return bomXml;
        }
        

        public override bool UpdateProductKnowledge(ref string sUpdatePKParams)
        {
            UpdateProductKnowledgeParams Parms = new UpdateProductKnowledgeParams();
            Parms.LoadSerialization(sUpdatePKParams);
            bool retCode = UpdateProductKnowledge(Parms);
            sUpdatePKParams = Parms.GetSerialization();
            return retCode;
        }

        /// <summary>
        /// Runs the stored line through product-knowledge conversion again in a new configurator
        /// session and returns the changes as XML. After conversion, each wall is checked against
        /// the serialized conformance rules when any are loaded, and the room is converted back
        /// into the line. The update succeeds when the caller ignores changed PK data or no
        /// part-change message appears. Any exception replaces the changes with fatal error XML.
        /// </summary>
        public override bool UpdateProductKnowledge(UpdateProductKnowledgeParams updatePKParams)
        {
            clsLineItemMaster lom = new clsLineItemMaster();
            lom.LoadSerialization(updatePKParams.SerializedLineItemMaster);
            PKConformanceRuleList ruleResults = new PKConformanceRuleList();
            // RunAgainstWalls is set on the result list, which also collects wall IDs and names in
            // the loop below.
            ruleResults.RunAgainstWalls = true;
            bool retCode = false;
            string changes = "";
            try
            {                
                // A fresh session ID is made for each update and shared with
                // ConfigurationSessionPerformanceData.
                m_ConfigAppObject.ConfiguratorSessionID = Guid.NewGuid();
                ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;

                // A brand mismatch returns false at once with fatal error XML. The finally still
                // runs, but this return skips the write-back at the end, so only ChangesXML is
                // set.
                if (lom.BrandID != m_iCurrentBrandID)
                {
                    string errorMsg = string.Format(Strings.TheCurrentBrand0DoesNotMatchTheBrandOfTheLineBeingUpdated1,
                        this.m_iCurrentBrandID, lom.BrandID);
                    updatePKParams.ChangesXML = GenerateErrorXML(errorMsg, PKConversionErrorLevels.Fatal, errorMsg);
                    return false;
                }
                ModfifyPkErrorXML(true);
                var convertor = GetConvertor();
                var conversionParameters = GetConverionParametersForUpdate(updatePKParams, lom);
                ARoom room = convertor.ConvertLIMToRoom(lom, conversionParameters);
                changes = conversionParameters.PKUpdateMessages;
                int wallIndex = 0;

              

                var pkConformanceRules = new PKConformanceRuleList();
                if (!string.IsNullOrEmpty(PKConformanceRulesSerialized))
                {
                    pkConformanceRules.LoadSerialization(this.PKConformanceRulesSerialized);
                }

                foreach (AWindowGroup wg in room.Walls)
                {
                    // Walls are counted by position. A wall's name is recorded only when WallNames
                    // has that index, but rules still run for unnamed walls.
                    if (pkConformanceRules.Count > 0)
                    {
                        string name = string.Empty;
                        if (wg.Room.WallNames.ContainsKey(wallIndex))
                        {
                            name = wg.Room.WallNames[wallIndex];
                            ruleResults.Walls.Add(wg.ID, name);
                        }
                        var results = RunPKConformanceRules(wg, pkConformanceRules);

                        foreach (var r in results)
                        {
                            ruleResults.Add(r);
                        }
                    }
                    wallIndex++;
                }
                
                lom = ConvertRoomToLIMForExistingLine(lom, room, true, true, false, false);

                // With IgnoreChangedPKData false, a single Conversion_Caused_Part_Change message
                // in changes makes MessageCount 1 and the result false.
                retCode = updatePKParams.IgnoreChangedPKData || (MessageCount(changes, PKConversionErrorLevels.Conversion_Caused_Part_Change) <= 0);
            }
            catch (System.Exception ex)
            {
                changes = GenerateFatalErrorXML(ex);
                retCode = false;
            }
            finally
            {
                // Errors from resetting the flag are swallowed so they cannot replace the update's
                // result.
                try
                {
                    ModfifyPkErrorXML(false);
                }
                catch 
                { 
                    // Exception need not be caught 
                }
            }
            // These outputs are written after both success and exception. After an exception, lom
            // holds the deserialized input unless the conversion back had already finished.
            updatePKParams.ChangesXML = changes;
            if(ruleResults != null) updatePKParams.SerializedConformanceRuleResults = ruleResults.GetSerialization();
            if (lom != null) updatePKParams.SerializedLineItemMaster = lom.GetSerialization();
            return retCode;
        }

        /// <summary>
        /// Supplies the configurator's pricing-retention settings, app config, version,
        /// special-description text, next minor line number and KeepLineNumbersOnCopy to the
        /// convertor; the four flags are passed through unchanged.
        /// </summary>
        public clsLineItemMaster ConvertRoomToLIMForExistingLine(clsLineItemMaster oldLIM, ARoom room, bool generateGroupings, bool generateSpecialBOM, bool combinedUpdateAndChangeForAlternate, bool forBOMGeneration)
        {
            return GetConvertor().ConvertRoomToLIMForExistingLine(oldLIM, room, generateGroupings, generateSpecialBOM, combinedUpdateAndChangeForAlternate, this.m_oAppConfigCP, base.KeepOverRidePricing, this.KeepOverriddenCustomerPricing, GetConfiguratorVersion(), WeltaRia.DECGraphic.DecGraphicResources.Strings.SpecialDescription, this.m_iNextMinorLineNumber, KeepLineNumbersOnCopy, forBOMGeneration);
        }

        /// <summary>
        /// Builds the conversion parameters shared by edit, lead time, BOM and GetRoom: screens
        /// follow bScreensRequired, UpdateTheWorld is on, and newLineFromCopy switches both the
        /// copy context and ID resetting. Every caller in this class passes false.
        /// </summary>
        private ARoom ConvertExistingLIMToRoom(clsLineItemMaster lom, bool newLineFromCopy)
        {
            var convertor = GetConvertor();
            var conversionParameters = new ConvertLIMToWGParams
            {
                LoadAssessmentConfiguration = TQWinAssessmentTypes.None,//currently there is no use-case for Wall Assessments under a SunRoom Configurator, so don't even try to load one                  
                DataAccess = oDA,
                ScreensRequired = this.bScreensRequired,
                Context = newLineFromCopy ? WindowGroupContexts.CopyFromRoomToqWin : WindowGroupContexts.EditDesign,
                ParentConfiguratorType = this.ParentConfiguratorType,
                UpdateTheWorld = true,
                ResetIDs = newLineFromCopy,
            };
            ARoom room = convertor.ConvertLIMToRoom(lom, conversionParameters);
            return room;
        }

        /// <summary>
        /// A null line is rejected with false and leaves any earlier stored line in place.
        /// </summary>
        public override bool LoadLineItemMaster(clsLineItemMaster lom)
        {
            if (lom != null)
            {
                m_oCurrentLIM = lom;
                return true;
            }
            else
            {
                return false;
            }
        }

        public override WindowAndDoorConfiguratorTypes WindowAndDoorConfiguratorType
        {
            get
            {
                return WindowAndDoorConfiguratorTypes.Sunroom;
            }
        }

        /// <summary>
        /// Exposes the edit-context conversion; the caller receives the room and its walls
        /// undisposed.
        /// </summary>
        public ARoom GetRoom(clsLineItemMaster lom)
        {
            return ConvertExistingLIMToRoom(lom, false);
        }

        /// <summary>
        /// The virtual default creates nothing and returns false.
        /// </summary>
        public virtual bool NewQuickProject(ConfiguratorLineItemMasterParams multiParams)
        {
            return false;
        }
    }
}
