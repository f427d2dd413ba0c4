/*
 * Rebuilds a windowset from an XML node in a fixed order. It reads scalar settings and flags
 * first, then sub-units, dimension answers, tip-to-tip dimension clones, mulls and layout
 * questions, and then loads each window, followed by library-object extensions, EDI mull creation
 * and common grille application. Problems such as removed answers, removed or added questions and
 * missing mull options are collected as PK conversion entries instead of being thrown, and at the
 * end they are turned into XML and appended to the returned text. bLoadingWindowset is raised near
 * the start and cleared once every window is loaded. EDIImport changes several steps: windows are
 * matched to the existing Windows list by position instead of being added to the grid, and the
 * moment layout questions load and layout changes apply depends on it. A series or windowset that
 * the data access reports as hidden stops the whole load with an exception.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using System.Xml;
using System.Globalization;
using TraceTool;

namespace WeltaRia
{
    /// <summary>
    /// This class handles the saving and storage of every windowset.
    /// </summary>
    public partial class Windowset : AWindowset
    {
        /// <summary>
        /// Fills this windowset from windowsetnode and returns the concatenated text from every
        /// window load, both library-object loads and the generated PK version XML. CheckPKUpdate
        /// turns on most conversion entries. A null oPrefs is replaced, createMulls runs the EDI
        /// mull creation after the windows load, and when EDIImport is set without HasCommonGrilles
        /// the node is probed for a common grille app and pattern that are applied at the very end.
        /// </summary>
        public sealed override string LoadSerialization(XmlNode windowsetnode, bool CheckPKUpdate, clsPreferencesList oPrefs, bool createMulls, bool EDIImport, bool HasCommonGrilles)
        {
            // Opens a trace scope that is closed by EndDebugTrace just before the method returns.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset LoadSerialization");

            // Swapping a null oPrefs for an empty list means every callee below
            // (LoadLayoutQuestions, Window.LoadSerialization and the grille and library loads)
            // receives a non-null list.
            if (oPrefs == null)
            {
                oPrefs = new clsPreferencesList();
            }
            XmlNode node;
            // Every floating-point value below is parsed with this provider. Integers and Booleans
            // go through Convert without it, so only the decimal values depend on the file's
            // culture.
            IFormatProvider culture = CultureInfo.InvariantCulture;

            if (windowsetnode.Attributes != null)
            {
                // A CultureInfo attribute replaces the invariant default. For example, a culture
                // name whose decimal separator is a comma makes "12,5" parse as 12.5 in startx,
                // starty, dimension values and mull sizes. The second argument asks CultureInfo to
                // honour user overrides for that culture.
                node = windowsetnode.Attributes.GetNamedItem("CultureInfo");
                if (node != null)
                {
                    culture = new CultureInfo(node.Value, true);
                }
            }
            // Collects the text returned by each window load in the windows loop, by the library
            // object and by the PK version XML. This concatenation is the method's return value.
            System.Text.StringBuilder SouceWindowsetxml = new System.Text.StringBuilder();
            XmlNode childnode;

            Guid questionGuid;
            Guid optionGuid;
            AWindow newwindow = null;
            Mull newmull = null;
            string answername = "";
            string questionname = "";
            bool answerfound = false;
            bool questionfound = false;
            bool sourceFileIsFromAnAppDatabase = false;
            int sourceCommonGrilleAppID = -1;
            int sourceCommonGrillePatternID = -1;
            bool localSubsystemInLibrary = false;
            // All conversion entries from every phase, including those from the library object and
            // the grille steps, gather here until they are turned into XML at the end.
            PKConversionErrorList serializationErrors = new PKConversionErrorList();
            bool dimensionAnswerQuestionWasFound = false;
            // Stays true through the windows loop and is reset only after the last window has been
            // loaded.
            bLoadingWindowset = true;


            // When this flag is true and EDIImport is set, layout questions are loaded and applied
            // before startx, starty, sub-units and dimensions are read. Otherwise they load after
            // the mulls.
            node = windowsetnode.SelectSingleNode("EDIImportLayoutBeforeDimensions");
            if (node != null)
            {
                sourceFileIsFromAnAppDatabase = Convert.ToBoolean(GetAttrValue(node));
            }

            // The && short-circuits, so HasCommonGrillePattern runs only when an app is found. If
            // it doesn't run, sourceCommonGrillePatternID stays -1, and localSubsystemInLibrary is
            // true only when both lookups succeed.
            if (EDIImport && !HasCommonGrilles)
            {
                localSubsystemInLibrary = HasCommonGrilleApp(windowsetnode, out sourceCommonGrilleAppID) && HasCommonGrillePattern(windowsetnode, out sourceCommonGrillePatternID);
            }

            // Unlike most elements, wsid is read with no presence check.
            node = windowsetnode.SelectSingleNode("wsid");
            wsid = Convert.ToInt32(GetAttrValue(node));
            // A windowset with no id element gets a fresh Guid, so it always ends up with an
            // identity. A malformed Guid string throws FormatException.
            node = windowsetnode.SelectSingleNode("id");
            if (node != null)
            {
                Guid guid = new Guid(GetAttrValue(node));
                ID = guid;
            }
            else
            {
                ID = Guid.NewGuid();
            }

            // BackendID follows the same rule as ID: it comes from the file when present and is a
            // new Guid otherwise.
            node = windowsetnode.SelectSingleNode("BackendID");
            if (node != null)
            {
                BackendID = new Guid(GetAttrValue(node));
            }
            else
            {
                BackendID = Guid.NewGuid();
            }

            // NumberHigh and NumberWide are passed to GetWindowSetVMulls further down when the
            // file has no mulls element.
            node = windowsetnode.SelectSingleNode("numberhigh");
            if (node != null)
            {
                NumberHigh = Convert.ToInt32(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("SourceAssessment");
            if (node != null)
            {
                // The enum cast accepts any integer, so a number outside TQWinAssessmentTypes is
                // stored unchanged.
                SourceAssessment = (TQWinAssessmentTypes)Convert.ToInt32(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("numberwide");
            if (node != null)
            {
                NumberWide = Convert.ToInt32(GetAttrValue(node));
            }

            // bool.Parse accepts only the literals True and False, with any letter case and
            // surrounding whitespace. A value such as "1" throws FormatException.
            node = windowsetnode.SelectSingleNode("showstartxindec");
            if (node != null)
            {
                ShowStartXInDec = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("showstartyindec");
            if (node != null)
            {
                ShowStartYInDec = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("xoffsetoverride");
            if (node != null)
            {
                XOffSetOverRide = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("yoffsetoverride");
            if (node != null)
            {
                YOffSetOverRide = bool.Parse(GetAttrValue(node));
            }
            // An all-zero Guid leaves XOffSetRef as it was. Otherwise a new Windowset sharing
            // odataaccess is created, and only its ID is set.
            node = windowsetnode.SelectSingleNode("xoffsetrefid");
            if (node != null)
            {
                Guid xoffsetrefid = new Guid(GetAttrValue(node));
                if (xoffsetrefid != Guid.Empty)
                {
                    XOffSetRef = new Windowset(odataaccess);
                    XOffSetRef.ID = xoffsetrefid;
                }
            }
            node = windowsetnode.SelectSingleNode("tiptotipvisible");
            if (node != null)
            {
                bTipToTipVisible = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("tiptotiptype");
            // The enum value is parsed with int.Parse and cast without a range check.
            if (node != null)
            {
                eTipToTipType = (TipToTipTypes)int.Parse(GetAttrValue(node));
            }


            node = windowsetnode.SelectSingleNode("tiptotipmasonryvisible");
            if (node != null)
            {
                bTipToTipMasonryVisible = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("tiptotipbrickmouldvisible");
            if (node != null)
            {
                bTipToTipBrickMouldVisible = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("tiptotipsashvisible");
            if (node != null)
            {
                bTipToTipSashOpeningVisible = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("tiptotipglassvisible");
            if (node != null)
            {
                bTipToTipGlassVisible = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("tiptotipinsidejambvisible");
            if (node != null)
            {
                bTipToTipInsideJambVisible = bool.Parse(GetAttrValue(node));
            }
            
            // These three element names are matched case-sensitively in mixed case, unlike the
            // lower-case tip-to-tip names around them.
            node = windowsetnode.SelectSingleNode("TipToTipGrilleVisible");
            if (node != null)
            {
                bTipToTipGrilleVisible = bool.Parse(GetAttrValue(node));
            }
            
            node = windowsetnode.SelectSingleNode("TipToTipUpperSashOnlyVisible");
            if (node != null)
            {
                bTipToTipUpperSashOnlyVisible = bool.Parse(GetAttrValue(node));
            }
            
            node = windowsetnode.SelectSingleNode("TipToTipLowerSashOnlyVisible");
            if (node != null)
            {
                bTipToTipLowerSashOnlyVisible = bool.Parse(GetAttrValue(node));
            }
            
            node = windowsetnode.SelectSingleNode("tiptotiprovisible");
            if (node != null)
            {
                bTipToTipROVisible = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("TipToTipCallSizeVisible");
            if (node != null)
            {
                TipToTipCallSizeVisible = bool.Parse(GetAttrValue(node));
            }
            node = windowsetnode.SelectSingleNode("overridestandard");
            if (node != null)
            {
                bOverrideStandard = bool.Parse(GetAttrValue(node));
            }

            // The name is kept as read, with no check against bOverrideStandard.
            node = windowsetnode.SelectSingleNode("OverriddenStandardName");
            if (node != null)
            {
                sOverriddenStandardName = GetAttrValue(node);
            }
            // Enumerating an XmlNode walks its direct children. Each child becomes a vertical Mull
            // whose only loaded field is MullID, taken from the child's first attribute whatever
            // its name.
            XmlNode childNodes = windowsetnode.SelectSingleNode("leftmulls");
            if (childNodes != null)
            {
                foreach (var node2 in childNodes)
                {
                    var curnode = (XmlNode)node2;
                    Mull temp = new Mull(MullOrientations.Vertical);

                    temp.MullID = new Guid(curnode.Attributes[0].Value);
                    leftmulls.Add(temp);
                }
            }

            // Right mulls are rebuilt the same way as left mulls: always vertical, with only
            // MullID set from the first attribute.
            childNodes = windowsetnode.SelectSingleNode("rightmulls");
            if (childNodes != null)
            {
                foreach (var node1 in childNodes)
                {
                    var curnode = (XmlNode)node1;
                    Mull temp = new Mull(MullOrientations.Vertical);

                    temp.MullID = new Guid(curnode.Attributes[0].Value);
                    rightmulls.Add(temp);
                }
            }

            // Each child needs both col and row, and each pair is added to gridpositions in file
            // order.
            childNodes = windowsetnode.SelectSingleNode("gridpositions");
            if (childNodes != null)
            {
                foreach (XmlNode node3 in childNodes.ChildNodes)
                {
                    GridPosition gridPosition = new GridPosition();
                    node = node3.SelectSingleNode("col");
                    gridPosition.Column = Convert.ToInt32(GetAttrValue(node));
                    node = node3.SelectSingleNode("row");
                    gridPosition.Row = Convert.ToInt32(GetAttrValue(node));
                    gridpositions.Add(gridPosition);
                }
            }

            // Facing, stacking and the flags that follow are plain casts or Boolean conversions.
            // Elements that are missing leave the current values in place.
            node = windowsetnode.SelectSingleNode("facing");
            if (node != null)
            {
                facing = (FacingTypes)Convert.ToInt32(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("facingansweredby");
            if (node != null)
            {
                FacingAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("stackingtype");
            if (node != null)
            {
                StackingType = (StackingTypes)Convert.ToInt32(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("autocalculatewindowstarty");
            if (node != null)
            {
                AutoCalculateWindowStartY = Convert.ToBoolean(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("custommulling");
            if (node != null)
            {
                CustomMulling = Convert.ToBoolean(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("custommullsadded");
            if (node != null)
            {
                bCustomMullsAdded = Convert.ToBoolean(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("isstandard");
            if (node != null)
            {
                IsStandard = Convert.ToBoolean(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("hidealignedwithmull");
            if (node != null)
            {
                HideAlignedWithMull = Convert.ToBoolean(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("HideCommonFrameMull");
            if (node != null)
            {
                HideCommonFrameMull = Convert.ToBoolean(GetAttrValue(node));
            }

            // Early layout path: only when the file sets EDIImportLayoutBeforeDimensions and this
            // is an EDI import. The late path after the mulls is skipped in exactly this case, so
            // layout questions load once per call.
            if (sourceFileIsFromAnAppDatabase && EDIImport)
            {
                LoadLayoutQuestions(windowsetnode, culture, serializationErrors, CheckPKUpdate, oPrefs);
                ApplyLayoutChangesWrap();
            }

            node = windowsetnode.SelectSingleNode("growsize");
            if (node != null)
            {
                GrowSize = Convert.ToBoolean(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("starty");
            if (node != null)
            {
                // starty and startx are parsed as double in the file's culture and narrowed to
                // float. They are read after any early layout changes, so a value in the file
                // overwrites whatever those changes set.
                StartY = (float)Convert.ToDouble(GetAttrValue(node), culture);
            }

            node = windowsetnode.SelectSingleNode("startx");
            if (node != null)
            {
                StartX = (float)Convert.ToDouble(GetAttrValue(node), culture);
            }

            node = windowsetnode.SelectSingleNode("visualindicator");
            if (node != null)
            {
                VisualIndicator = GetAttrValue(node);
            }
            
            node = windowsetnode.SelectSingleNode("centerstacked");
            if (node != null)
            {
                CenterStacked = Convert.ToBoolean(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("FlankerCallSizeAvailability");
            if (node != null)
            {
                // Convert.ToByte throws OverflowException for values outside 0 to 255, so the
                // availability must fit in a byte before the enum cast.
                this.FlankerCallSizeAvailability = (FlankerCallSizeAvailability)Convert.ToByte(GetAttrValue(node));
            }

            node = windowsetnode.SelectSingleNode("ProductListSelections");
            if (node != null)
            {
                // Any existing selection object is replaced by a new one, which then reads its own
                // fields from the same node.
                ProductListSelections = new ProductListSelectionParameters();
                ProductListSelections.LoadSerialization(node);
            }

            // This code creates the windows in the Windowset
            childNodes = windowsetnode.SelectSingleNode("subunits");
            if (childNodes != null)
            {
                // Each window element under subunits is loaded into a new slot (newSubunit starts
                // as null) and added to m_SubUnits. The text returned by the load is discarded
                // here, unlike in the main windows loop. The last argument is true only when
                // neither HasCommonGrilles nor a library grille subsystem applies.
                XmlNodeList windowNodes = childNodes.SelectNodes("window");
                foreach (XmlNode node7 in windowNodes)
                {
                    AWindow newSubunit = null;
                    Window.LoadSerialization(ref newSubunit, node7, CheckPKUpdate, odataaccess, this, oPrefs, EDIImport, (!HasCommonGrilles && !localSubsystemInLibrary));
                    m_SubUnits.Add(newSubunit);
                }
            }

            // Records the DimensionID of every file dimension that matched a library dimension. It
            // is used below to flag library dimensions that the file never mentions.
            List<Guid> windowsetDimensionGuids = new List<Guid>();
            childNodes = windowsetnode.SelectSingleNode("dimensions");
            if (childNodes != null)
            {

                foreach (var node1 in childNodes.ChildNodes)
                {
                    var curchildnode = (XmlNode)node1;

                    node = curchildnode.SelectSingleNode("id");
                    if (node != null)
                    {
                        // A present id must be a valid Guid string. A missing one falls back to
                        // Guid.Empty, so the lookup below depends on the backend name.
                        questionGuid = new Guid(GetAttrValue(node));
                    }
                    else
                    {
                        // This question is from an AppConfig Database, which will not contain Guids
                        questionGuid = Guid.Empty;
                    }

                    node = curchildnode.SelectSingleNode("displayname");
                    if (node != null)
                    {
                        questionname = GetAttrValue(node);
                    }
                    // This shouldn't get stored to a file without a display name
                    // but put a safeguard for it.
                    else
                    {
                        questionname = "Unknown";
                    }

                    // The backend name stays empty when absent, and an empty name disables the
                    // fallback lookup.
                    string questionBackendName = "";
                    node = curchildnode.SelectSingleNode("backendname");
                    if (node != null)
                    {
                        questionBackendName = GetAttrValue(node);
                    }


                    dimensionAnswerQuestionWasFound = false;
                    // Looks up by Guid first and by backend name only if that fails. For example,
                    // an entry with no id but backendname "W" still matches a dimension indexed by
                    // "W".
                    Dimension curdimension = dimensions[questionGuid];
                    if (curdimension == null && !string.IsNullOrEmpty(questionBackendName))
                    {
                        //See if the backend name line up instead
                        curdimension = dimensions[questionBackendName];
                    }
                    dimensionAnswerQuestionWasFound = curdimension != null;

                    // Only matched dimensions receive values. An unmatched entry contributes just
                    // the QuestionRemoved entry after this block, when CheckPKUpdate is set.
                    if (dimensionAnswerQuestionWasFound)
                    {
                        windowsetDimensionGuids.Add(curdimension.DimensionID);
                        node = curchildnode.SelectSingleNode("answeredby");
                        if (node != null)
                        {
                            curdimension.AnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(node));
                        }

                        node = curchildnode.SelectSingleNode("currentanswerid");
                        if (node != null)
                        {
                            optionGuid = new Guid(GetAttrValue(node));
                        }
                        else
                        {
                            optionGuid = Guid.Empty;
                        }

                        // An empty or missing currentanswerid leaves CurrentAnswer untouched and
                        // skips the answer checks.
                        if (optionGuid != Guid.Empty)
                        {
                            node = curchildnode.SelectSingleNode("answername");
                            if (node != null)
                            {
                                // answername is used only as text in conversion messages. The
                                // answer itself is found by optionGuid.
                                answername = GetAttrValue(node);
                            }
                            else
                            {
                                answername = "Unknown";
                            }

                            answerfound = false;

                            // The Answers indexer is used as a lookup that returns null on a miss.
                            // Only a hit replaces CurrentAnswer.
                            if (curdimension.Answers[optionGuid] != null)
                            {
                                curdimension.CurrentAnswer = curdimension.Answers[optionGuid];
                                answerfound = true;
                            }

                            // A missed answer becomes a Warning only when the config flag is on
                            // and the dimension has no default answer. Every other miss is an
                            // Information entry saying the answer was removed. For example, with
                            // the flag off, a miss always yields Information.
                            if (CheckPKUpdate && !answerfound)
                            {
                                if (m_oParadigmPlusAppConfig.DisplayPKUpdateUnansweredErrors && (!curdimension.HasDefaultAnswer()))
                                {
                                    PKConversionErrors curerr = new PKConversionErrors();
                                    curerr.ErrorMessage = string.Format(WeltaRia.WindowClassLibraryResources.Strings.NoDefaultAnswerForQuestion, questionname);
                                    curerr.ObjectName = answername;
                                    curerr.PKConversionError = PKConversionErrorsType.Dimension;
                                    curerr.PKConversionErrorLevel = PKConversionErrorLevels.Warning;
                                    serializationErrors.Add(curerr);
                                }
                                else
                                {
                                    PKConversionErrors curerr = new PKConversionErrors();
                                    curerr.ErrorMessage = string.Format(WeltaRia.WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, answername, questionname);
                                    curerr.ObjectName = answername;
                                    curerr.PKConversionError = PKConversionErrorsType.Dimension;
                                    curerr.PKConversionErrorLevel = PKConversionErrorLevels.Information;
                                    serializationErrors.Add(curerr);
                                }
                            }
                        }

                        node = curchildnode.SelectSingleNode("edivalue");
                        if (node != null)
                        {
                            // For a MultiChoiceNumeric dimension the edivalue is an answer name
                            // looked up in Answers. Any other type treats edivalue as a number in
                            // the file's culture.
                            if (curdimension.QuestionType == QuestionTypes.MultiChoiceNumeric)
                            {
                                string EDIName = GetAttrValue(node);
                                Answer EDIAnswer = curdimension.Answers[EDIName];
                                if (EDIAnswer != null)
                                {
                                    // The found answer is passed to TrackDimensionChange with the
                                    // dimension's current AnsweredBy, which may have just been set
                                    // from the file.
                                    TrackDimensionChange(curdimension, EDIAnswer, curdimension.AnsweredBy);
                                }
                                else if (m_oParadigmPlusAppConfig.DisplayPKUpdateUnansweredErrors && CheckPKUpdate &&
                                    (!curdimension.HasDefaultAnswer()))
                                {
                                    PKConversionErrors curerr = new PKConversionErrors();
                                    curerr.ErrorMessage = string.Format(WeltaRia.WindowClassLibraryResources.Strings.NoDefaultAnswerForQuestion, questionBackendName);
                                    curerr.ObjectName = EDIName;
                                    curerr.PKConversionError = PKConversionErrorsType.Dimension;
                                    curerr.PKConversionErrorLevel = PKConversionErrorLevels.Warning;
                                    serializationErrors.Add(curerr);
                                }
                                else
                                {
                                    PKConversionErrors curerr = new PKConversionErrors();
                                    curerr.ErrorMessage = string.Format(WeltaRia.WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, EDIName, questionBackendName);
                                    curerr.ObjectName = EDIName;
                                    curerr.PKConversionError = PKConversionErrorsType.Dimension;
                                    curerr.PKConversionErrorLevel = PKConversionErrorLevels.Information;
                                    serializationErrors.Add(curerr);
                                }
                            }
                            else
                            {
                                // If it's not an option, it doesn't keep track of what happens to
                                // it if the imported value is missing.
                                TrackDimensionChange(curdimension, (float)Convert.ToDouble(GetAttrValue(node), culture), curdimension.AnsweredBy);
                            }
                        }

                        node = curchildnode.SelectSingleNode("locked");
                        if (node != null)
                        {
                            curdimension.Locked = Convert.ToBoolean(GetAttrValue(node));
                        }

                        // The value element is applied after edivalue handling, so when both are
                        // present the assignment here is the later of the two.
                        node = curchildnode.SelectSingleNode("value");
                        if (node != null)
                        {
                            curdimension.Value = (float)Convert.ToDouble(GetAttrValue(node), culture);
                        }

                        node = curchildnode.SelectSingleNode("syncwhenstacking");
                        if (node != null)
                        {
                            curdimension.SyncWhenStacking = Boolean.Parse(GetAttrValue(node));
                        }

                        node = curchildnode.SelectSingleNode("visible");
                        if (node != null)
                        {
                            curdimension.Visible = Convert.ToBoolean(GetAttrValue(node));
                        }

                        node = curchildnode.SelectSingleNode("stoptype"); 
                        if (node != null)
                        {
                            curdimension.StopType = (StopTypeEnum)Convert.ToInt32(GetAttrValue(node));
                        }

                        node = curchildnode.SelectSingleNode("ShowAlternateUOM");
                        if (node != null)
                        {
                            curdimension.ShowAlternateUOM = Convert.ToBoolean(GetAttrValue(node));
                        }

                        // A tolerance is applied only when present. Like the other floats it is
                        // parsed in the file's culture and narrowed.
                        node = curchildnode.SelectSingleNode("CompareValueTolerance");
                        if (node != null)
                        {
                            curdimension.CompareValueTolerance = (float)Convert.ToDouble(GetAttrValue(node), culture);
                        }

                    }

                    // Any dimension entry that matched neither by Guid nor by backend name is
                    // reported as removed, named by its display name, or by "Unknown" when that is
                    // absent.
                    if (CheckPKUpdate && !dimensionAnswerQuestionWasFound)
                    {
                        PKConversionErrors curerr = new PKConversionErrors();
                        curerr.ErrorMessage = string.Format(WeltaRia.WindowClassLibraryResources.Strings.QuestionHasBeenRemoved, questionname);
                        curerr.ObjectName = questionname;
                        curerr.PKConversionError = PKConversionErrorsType.QuestionRemoved;
                        curerr.PKConversionErrorLevel = PKConversionErrorLevels.Information;
                        serializationErrors.Add(curerr);
                    }
                }
            }

            //In rare case where the WindowSet being loaded has no questions referenced inside of it, then we don't want to trigger any PK Conversion warnings/errors for these
            if (CheckPKUpdate && windowsetDimensionGuids.Count > 0 && dimensions != null)
            {
                bool foundDimSetInPackage;

                // For each library dimension, scans the matched Guids. Any library dimension not
                // referenced by the file is reported as added. For example, with library
                // dimensions A, B and C and a file matching A and C, one QuestionAdded entry is
                // produced, for B.
                foreach (Dimension curDimInLibrary in dimensions)
                {
                    foundDimSetInPackage = false;

                    foreach (var curDimInPackageGuid in windowsetDimensionGuids)
                    {
                        if (curDimInLibrary.DimensionID == curDimInPackageGuid)
                        {
                            foundDimSetInPackage = true;
                            break;
                        }
                    }

                    //This is a "preemptive flagging of the dimension questions" that hidden in the local library which were added to the package
                    if (!foundDimSetInPackage)
                    {
                        PKConversionErrors curerr = new PKConversionErrors();
                        curerr.ErrorMessage = string.Format(WeltaRia.WindowClassLibraryResources.Strings.QuestionHasBeenAdded, curDimInLibrary.DisplayName);
                        curerr.ObjectName = curDimInLibrary.DisplayName;
                        curerr.PKConversionError = PKConversionErrorsType.QuestionAdded;
                        curerr.PKConversionErrorLevel = PKConversionErrorLevels.Information;
                        serializationErrors.Add(curerr);
                    }

                }
            }


            // The list is emptied once the added-question check is done.
            windowsetDimensionGuids.Clear();

            #region "Absolutely need to still be doing this for legacy Flexible Packages because I need to know that the Windowset itself has been sized correctly"
            // Records the windowset's bounds after startx, starty and the dimensions have been
            // loaded, as the previous box for later size comparison.
            PreviousBox = new DorroTo.RenderControl.ZALDETIARectangleF(fStartX, fStartY, Width, Height);
            #endregion

            // This part creates the tiptotip dimensions
            childNodes = windowsetnode.SelectSingleNode("tiptotipdimensions");
            if (childNodes != null)
            {
                // Each tip-to-tip entry needs an id. Its backend name defaults to empty and is
                // copied onto the clone even when empty.
                foreach (var node2 in childNodes.ChildNodes)
                {
                    var curchildnode = (XmlNode)node2;
                    string notfoundcurdimbackendname = "";

                    node = curchildnode.SelectSingleNode("id");
                    questionGuid = new Guid(GetAttrValue(node));

                    node = curchildnode.SelectSingleNode("backendname");
                    
                    if (node != null)
                    {
                        notfoundcurdimbackendname = GetAttrValue(node);
                    }

                    dimensionAnswerQuestionWasFound = false;

                    // Only the first dimension with a matching DimensionID is used (the loop
                    // breaks after adding it). An entry with no match adds nothing and records no
                    // conversion entry.
                    foreach (Dimension tempDimension in dimensions)
                    {
                        if (tempDimension.DimensionID == questionGuid)
                        {
                            //If all you do is add the dimension already found in the windowset's dimensions collection to the tip to tip dimensions, .NET Array insertion will actually move this
                            //line item out of the original windowset line item.  In addition to not being the intended functionality, these wacky
                            //movements also cause the recalc to behave oddly after we save.  Additionally, we need to make cloned copies instead, because
                            //tip to tip dims are supposed to respect barcode save states *differently* than non-tip to tips
                            Dimension curtemplate = (Dimension)tempDimension.Clone();

                            // The clone takes the file's id and backend name, replacing whatever
                            // it copied from the source dimension.
                            curtemplate.DimensionID = questionGuid;
                            curtemplate.BackendName = notfoundcurdimbackendname;

                            dimensionAnswerQuestionWasFound = true;

                            node = curchildnode.SelectSingleNode("answeredby");
                            if (node != null)
                            {
                                curtemplate.AnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(node));
                            }

                            node = curchildnode.SelectSingleNode("currentanswerid");
                            if (node != null)
                            {
                                optionGuid = new Guid(GetAttrValue(node));
                            }
                            else
                            {
                                optionGuid = Guid.Empty;
                            }

                            // A displayname in the file overrides the cloned display name. The
                            // original dimension keeps its own name.
                            node = curchildnode.SelectSingleNode("displayname");
                            if (node != null)
                            {
                                curtemplate.DisplayName = GetAttrValue(node);
                            }

                            if (optionGuid != Guid.Empty)
                            {
                                node = curchildnode.SelectSingleNode("answername");
                                if (node != null)
                                {
                                    answername = GetAttrValue(node);
                                }
                                else
                                {
                                    answername = "Unknown";
                                }

                                answerfound = false;

                                // On a hit the answer comes from the clone's Answers. On a miss
                                // only the Warning case is reported, because this path has no
                                // Information branch.
                                if (curtemplate.Answers[optionGuid] != null)
                                {
                                    curtemplate.CurrentAnswer = curtemplate.Answers[optionGuid];
                                    answerfound = true;
                                }
                                else if (m_oParadigmPlusAppConfig.DisplayPKUpdateUnansweredErrors & CheckPKUpdate && (!curtemplate.HasDefaultAnswer()))
                                {
                                    PKConversionErrors curerr = new PKConversionErrors();
                                    curerr.ErrorMessage = string.Format(WeltaRia.WindowClassLibraryResources.Strings.NoDefaultAnswerForQuestion, curtemplate.BackendName);
                                    curerr.ObjectName = answername;
                                    curerr.PKConversionError = PKConversionErrorsType.Dimension;
                                    curerr.PKConversionErrorLevel = PKConversionErrorLevels.Warning;
                                    serializationErrors.Add(curerr);
                                }
                            }

                            node = curchildnode.SelectSingleNode("locked");
                            if (node != null)
                            {
                                curtemplate.Locked = Convert.ToBoolean(GetAttrValue(node));
                            }

                            // value and visible have no presence checks here, unlike the main
                            // dimension loop.
                            node = curchildnode.SelectSingleNode("value");
                            curtemplate.Value = (float)Convert.ToDouble(GetAttrValue(node), culture);

                            node = curchildnode.SelectSingleNode("syncwhenstacking");
                            if (node != null)
                            {
                                curtemplate.SyncWhenStacking = Boolean.Parse(GetAttrValue(node));
                            }

                            node = curchildnode.SelectSingleNode("visible");
                            curtemplate.Visible = Convert.ToBoolean(GetAttrValue(node));                            

                            // The clone, not the library dimension, is what joins
                            // TipToTipDimensions.
                            TipToTipDimensions.Add(curtemplate);

                            break;
                        }
                    }
                }
            }

            // This part creates the mulls
            childNodes = windowsetnode.SelectSingleNode("mulls");

            // If there are no mulls in this windowset, get the WindowSets default ones from the database.
            if (childNodes == null)
            {
                // With no mulls element, vertical mulls are fetched only when the set is more than
                // one window wide. Otherwise mulls is left as it was.
                if (NumberWide > 1)
                {
                    //Super fast because it's already populated
                    mulls = (MullList)odataaccess.GetWindowSetVMulls(this.WSID, this.NumberWide, this.NumberHigh);
                }
            }

            else
            {

                MullOrientations orientation;

                // Each mull element defaults to vertical when mullorientation is missing.
                foreach (var node3 in childNodes.ChildNodes)
                {
                    XmlNode curchildnode = (XmlNode)node3;
                    newmull = null;
                    orientation = MullOrientations.Vertical;

                    node = curchildnode.SelectSingleNode("mullorientation");
                    if (node != null)
                    {
                        orientation = (MullOrientations)Convert.ToInt32(GetAttrValue(node));
                    }

                    // A WSID of -1 gets a custom mull from the helper. For any other WSID the data
                    // access supplies a vertical or horizontal mull, and any other orientation
                    // leaves newmull null.
                    if (WSID > -1)
                    {
                        switch (orientation)
                        {
                            //Really fast because it's already populated
                            case MullOrientations.Vertical:
                                {
                                    newmull = (Mull)odataaccess.GetWindowSetVMull(WSID);
                                    break;
                                }
                            case MullOrientations.Horizontal:
                                {
                                    newmull = (Mull)odataaccess.GetWindowSetHMull(WSID);
                                    break;
                                }
                            default:
                                {
                                    break;
                                }
                        }
                    }
                    else
                    {
                        newmull = MullCreationHelper.CreateNewCustomMull(orientation);
                    }

                    // Guarantees a mull object for every element, falling back to a plain Mull of
                    // the chosen orientation.
                    if (newmull == null)
                    {
                        newmull = new Mull(orientation);
                    }

                    // mullid is read with no presence check and overwrites whatever id the fetched
                    // or created mull carried.
                    node = curchildnode.SelectSingleNode("mullid");
                    Guid id = new Guid(GetAttrValue(node));
                    newmull.MullID = id;

                    node = curchildnode.SelectSingleNode("answeredby");
                    if (node != null)
                    {
                        newmull.AnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(node));
                    }

                    node = curchildnode.SelectSingleNode("mullvalueansweredby");
                    if (node != null)
                    {
                        newmull.MullValueAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(node));
                    }

                    node = curchildnode.SelectSingleNode("mulltypeansweredby");
                    if (node != null)
                    {
                        newmull.MullTypeAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(node));
                    }

                    node = curchildnode.SelectSingleNode("mulloptionansweredby");
                    if (node != null)
                    {
                        newmull.MullOptionAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(node));
                    }

                    node = curchildnode.SelectSingleNode("mullmirroransweredby");
                    if (node != null)
                    {
                        newmull.MullMirrorAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(node));
                    }

                    node = curchildnode.SelectSingleNode("visualindicator");
                    if (node != null)
                    {
                        newmull.VisualIndicator = GetAttrValue(node);
                    }

                    // mulltype is read with no presence check. It decides later whether the mull
                    // is treated as structural.
                    node = curchildnode.SelectSingleNode("mulltype");
                    newmull.MullType = (MullTypes)Convert.ToInt32(GetAttrValue(node));

                    node = curchildnode.SelectSingleNode("currentanswerid");
                    if (node != null)
                    {
                        optionGuid = new Guid(GetAttrValue(node));
                    }
                    else
                    {
                        optionGuid = Guid.Empty;
                    }

                    if (optionGuid != Guid.Empty)
                    {
                        node = curchildnode.SelectSingleNode("answername");
                        if (node != null)
                        {
                            answername = GetAttrValue(node);
                        }
                        else
                        {
                            answername = "Unknown";
                        }

                        answerfound = false;

                        // Linear search of the mull's own Answers by ID. The first match becomes
                        // CurrentAnswer.
                        foreach (Answer curanswer in newmull.Answers)
                        {
                            if (curanswer.ID == optionGuid)
                            {
                                newmull.CurrentAnswer = curanswer;
                                answerfound = true;
                                break;
                            }
                        }

                        if (CheckPKUpdate && !answerfound)
                        {
                            PKConversionErrors curerr = new PKConversionErrors();
                            // The message names the height question for horizontal mulls and the
                            // width question for all other orientations.
                            string stackingQuestionText = (newmull.MullOrientation == MullOrientations.Horizontal) ? ParadigmPlusAppConfig.MullHeightQuestionName : ParadigmPlusAppConfig.MullWidthQuestionName;
                            curerr.ErrorMessage = string.Format(WeltaRia.WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, answername, stackingQuestionText);
                            curerr.ObjectName = answername;
                            curerr.PKConversionError = PKConversionErrorsType.Mull;
                            curerr.PKConversionErrorLevel = PKConversionErrorLevels.Information;
                            serializationErrors.Add(curerr);
                        }
                    }
                    else
                    {
                        // Set it to null here because Answers always has a default answer...
                        newmull.CurrentAnswer = null;
                    }

                    node = curchildnode.SelectSingleNode("locked");
                    if (node != null)
                    {
                        newmull.Locked = Convert.ToBoolean(GetAttrValue(node));
                    }

                    // value, width and height are read with no presence checks. All are parsed in
                    // the file's culture and narrowed to float.
                    node = curchildnode.SelectSingleNode("value");
                    newmull.Value = (float)Convert.ToDouble(GetAttrValue(node), culture);

                    node = curchildnode.SelectSingleNode("startx");
                    if (node != null)
                    {
                        newmull.StartX = (float)Convert.ToDouble(GetAttrValue(node), culture);
                    }

                    node = curchildnode.SelectSingleNode("starty");
                    if (node != null)
                    {
                        newmull.StartY = (float)Convert.ToDouble(GetAttrValue(node), culture);
                    }

                    node = curchildnode.SelectSingleNode("visualindicator");
                    if (node != null)
                    {
                        newmull.VisualIndicator = GetAttrValue(node);
                    }

                    node = curchildnode.SelectSingleNode("width");
                    newmull.Width = (float)Convert.ToDouble(GetAttrValue(node), culture);
                    node = curchildnode.SelectSingleNode("height");
                    newmull.Height = (float)Convert.ToDouble(GetAttrValue(node), culture);

                    node = curchildnode.SelectSingleNode("CompareValueTolerance");
                    if (node != null)
                    {
                        newmull.CompareValueTolerance = (float)Convert.ToDouble(GetAttrValue(node), culture);
                    }

                    // The previous box is built from the StartX, StartY, Width and Height just
                    // loaded, so it reflects the file's geometry.
                    newmull.PreviousBox = new DorroTo.RenderControl.ZALDETIARectangleF(newmull.StartX, newmull.StartY, newmull.Width, newmull.Height);
                    
                    //Legacy Elliant MullCustomAnswer support
                    if (m_oParadigmPlusAppConfig.UseExtendedMullDatabaseStructure)
                    {
                        node = curchildnode.SelectSingleNode("MullCustomAnswer");
                        if (node != null)
                        {
                            newmull.MullCustomAnswer = (MullCustomAnswer)Convert.ToInt32(GetAttrValue(node));
                        }

                        node = curchildnode.SelectSingleNode("customvalue");
                        if (node != null)
                        {
                            newmull.IsCustom = Boolean.Parse(GetAttrValue(node));
                        }


                        // Question data loads after MullCustomAnswer and IsCustom, so those are
                        // already set when the option lookup below runs.
                        node = curchildnode.SelectSingleNode("xmullquestions");
                        if (node != null)
                        {
                            newmull.LoadQuestionSerialization(node);
                        }

                     

                        // Non-structural mulls select an option from the file. Structural mulls
                        // always lose their answer and option and are marked custom.
                        if (newmull.MullType != MullTypes.Structural)
                        {
                            node = curchildnode.SelectSingleNode("selectedmulloption");
                            if (node != null)
                            {
                                //Mull questions need to have CustomAnswer loaded first
                                //But have to load this at the end because option sets
                                //Depend on Custom Answer and Mull Type
                                string mulloptionquestionname = "";
                                // The first value is the option id to match against MullOptions.
                                // The value fetched with index 1 is only the name used in the
                                // conversion message.
                                int mulloptionid = Convert.ToInt32(GetAttrValue(node));
                                mulloptionquestionname = GetAttrValue(node, 1);

                                answerfound = false;

                                foreach (MullOption tempfind in newmull.MullOptions)
                                {
                                    if (tempfind.MullID == mulloptionid)
                                    {
                                        newmull.SelectedMullOption = tempfind;
                                        answerfound = true;
                                        break;
                                    }
                                }

                                if (CheckPKUpdate && !answerfound)
                                {
                                    PKConversionErrors curerr = new PKConversionErrors();
                                    curerr.ErrorMessage = string.Format(WeltaRia.WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, mulloptionquestionname, ParadigmPlusAppConfig.MullOptionQuestionName);
                                    curerr.ObjectName = mulloptionquestionname;
                                    curerr.PKConversionError = PKConversionErrorsType.Mull;
                                    curerr.PKConversionErrorLevel = PKConversionErrorLevels.Information;
                                    serializationErrors.Add(curerr);
                                }
                                // When no option is selected yet, the first option becomes the
                                // selection. For example, saved id 7 with options whose ids are 3
                                // and 5 gives a removed-answer entry (when CheckPKUpdate is set)
                                // and selects the option with id 3.
                                if (newmull.SelectedMullOption == null && newmull.MullOptions.Count > 0)
                                {
                                    newmull.SelectedMullOption = newmull.MullOptions[0];
                                }

                            }
                        }
                        else
                        {
                            newmull.CurrentAnswer = null;
                            newmull.IsCustom = true;
                            newmull.SelectedMullOption = null;
                        }
                    }

                    // The library object reads its own mull fields from the same element after the
                    // core fields are set.
                    libraryobject.LoadMullPKSerialization(newmull, curchildnode);

                    // Loaded mulls go to vmulls, whatever their orientation.
                    vmulls.Add(newmull);
                }


            }


            // This is the complement of the early layout condition, so layout questions are loaded
            // once per call. Non-EDI loads take this path without applying layout changes here.
            if (!sourceFileIsFromAnAppDatabase || !EDIImport)
            {
                LoadLayoutQuestions(windowsetnode, culture, serializationErrors, CheckPKUpdate, oPrefs);
            }


            // EDI imports without the early-layout flag apply their layout changes here, after the
            // mulls. With the flag they were applied before the dimensions.
            if (EDIImport && !sourceFileIsFromAnAppDatabase)
            {
                ApplyLayoutChangesWrap();
            }


            // This part creates the windows
            XmlNode windowsnode;
            // The windows element is read with no presence check. Its children are processed in
            // file order, and i tracks the position.
            windowsnode = windowsetnode.SelectSingleNode("windows");
            int i = 0;
            foreach (XmlNode curwindownode in windowsnode.ChildNodes)
            {
                //TQ 2305 Begin
                int curWindowBackendSeriesId = -1;
                string seriesID = string.Empty;
                // The series id comes from the Value attribute of seriesid. When it is missing or
                // not an integer, TryParse sets curWindowBackendSeriesId to 0, which skips the
                // windowset check below because that check requires a value above 0.
                XmlNode seriesIDNode = curwindownode.SelectSingleNode("seriesid");
                if (seriesIDNode != null && seriesIDNode.Attributes["Value"] != null)
                {
                    seriesID = seriesIDNode.Attributes["Value"].Value;
                }
                if (int.TryParse(seriesID, out curWindowBackendSeriesId))
                {
                    // A series hidden by the data access stops the whole load with
                    // MissingSeriesException, naming the series. No partial result is returned.
                    bool seriesIsHidden = odataaccess.DetermineCPRFForWindowsetOrSeries(null, curWindowBackendSeriesId);
                    if (seriesIsHidden)
                    {
                        string hiddenSeriesName = odataaccess.GetSeriesNameFromID(curWindowBackendSeriesId);
                        throw new MissingSeriesException(string.Format(WeltaRia.WindowClassLibraryResources.Strings.SeriesSetUsedHiddenByCPFR, hiddenSeriesName));
                    }
                }

                // Only a windowset loaded from the database (WSID above -1) with a real series is
                // checked. If it is hidden, MissingWindowsetException is thrown with this
                // windowset's Name.
                if (WSID > -1 && curWindowBackendSeriesId > 0)
                {
                    bool windowSetIsHidden = odataaccess.DetermineCPRFForWindowsetOrSeries(WSID, curWindowBackendSeriesId);
                    if (windowSetIsHidden)
                    {
                        throw new MissingWindowsetException(string.Format(WeltaRia.WindowClassLibraryResources.Strings.WindowSetUsedHiddenByCPFR, Name));
                    }
                }

                //TQ 2305 End

                newwindow = null;

                // Files and existing windows are matched purely by position. The i-th window
                // element is loaded into the i-th entry of Windows, so the file's window order
                // must match Windows.
                if (EDIImport)
                {
                    // use the pre-loaded windows to help match up the answers
                    newwindow = Windows[i];
                }
                // Passes the same common-grille flag as the sub-unit loop. The text returned by
                // each window is appended to the result.
                SouceWindowsetxml.Append(Window.LoadSerialization(ref newwindow, curwindownode, CheckPKUpdate, odataaccess, this, oPrefs, EDIImport, (!HasCommonGrilles && !localSubsystemInLibrary)));
                // A window's mulls are loaded only after the window itself has been loaded from
                // its element.
                LoadWindowMulls(curwindownode, newwindow);
                newwindow.TrackQuestionChange();
                // Only windows from non-EDI loads are added to the grid. EDI loads reuse entries
                // from Windows and do not add them.
                if (!EDIImport)
                {
                    grid.AddWindow(newwindow);
                }
                i++;
            }

            // Cleared once every window is loaded, before the library loads, mull creation and
            // window filling that follow.
            bLoadingWindowset = false;

            // The library object is called twice: this overload adds text to the result, and the
            // one below returns conversion entries that are merged into serializationErrors.
            SouceWindowsetxml.Append(libraryobject.LoadWindowsetPKSerialization(this, windowsetnode));
            serializationErrors.AddRange(libraryobject.LoadWindowsetPKSerialization(this, new PKLoadSerializationParams(windowsetnode, CheckPKUpdate, oPrefs)));

            // EDI mulls are created only after all windows and the library data are in place, and
            // before the windows are filled.
            if (createMulls)
            {
                CreateMullsForEDI();
            }
            FillWindowsWrap();


            // Runs only when the earlier probe found both a common grille app and a pattern. Both
            // steps read the same node with the IDs found then.
            if (localSubsystemInLibrary)
            {
                PKConversionErrorList grilleerr = new PKConversionErrorList();
                ApplyCommonGrilleApp(windowsetnode, sourceCommonGrilleAppID,  EDIImport, culture, oPrefs, grilleerr, CheckPKUpdate);
                serializationErrors.AddRange(grilleerr);
                // Emptied between the two grille steps so the pattern step starts with an empty
                // list, and each step's entries are merged into serializationErrors exactly once.
                grilleerr.Clear();
               
                ApplyCommonGrillePattern(windowsetnode, sourceCommonGrillePatternID, EDIImport, culture, oPrefs, grilleerr, CheckPKUpdate);
                serializationErrors.AddRange(grilleerr);
            }

            // The PK version XML is generated from every entry collected so far, including the
            // library and grille entries, and appended last.
            SouceWindowsetxml.Append(WindowGroup.GeneratePKVersionXML(serializationErrors));

            WindowClassLibTraceHelper.EndDebugTrace(this);
            
            // The result is the concatenation of window texts, library-object text and PK version
            // XML, in that order.
            return SouceWindowsetxml.ToString();
        }

    }
}
