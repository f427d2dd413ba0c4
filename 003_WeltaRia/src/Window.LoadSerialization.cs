/*
 * Rebuilds a Window from XML. The instance LoadSerialization reads the window node's shape,
 * product and identity fields and, for a window loaded from a template, transforms the window to
 * match them. It then fills in subunits (each loaded recursively through the static overload),
 * grid positions, dimensions, question groups, glasses, stained glass and grilles, and finally
 * hands the node to libraryobject. Problems found along the way go into a PKConversionErrorList,
 * which is turned into XML by WindowGroup.GeneratePKVersionXML and returned ahead of any text
 * returned by nested loads. GetWindowFromDataAccess builds the empty window to fill from the "wid"
 * and "templates" elements. GetStandardWrappingQuestions separately builds a fresh question group
 * list from the "wrapping" section. Numbers are parsed with the culture named in a CultureInfo
 * attribute, or with the invariant culture when there is none.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing.Drawing2D;
using System.Xml;
using System.Text;
using DorroTo.RenderControl;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary.Preferences;

namespace WeltaRia
{
    /// <summary>
    /// Class WeltaRia.Window
    /// </summary>
    public partial class Window : AWindow
    {
        #region Methods and Functions

        #region Wrapping questions and VSA script
        /// <summary>
        /// Gets the standard wrapping questions.
        /// </summary>
        /// <param name="windowserialization">The windowserialization.</param>
        /// <returns>The question groups found in the wrapping section of the serialization.</returns>


        public sealed override QuestionGroupList GetStandardWrappingQuestions(String windowserialization)
        {
            // Opens a debug trace that is closed by EndDebugTrace just before the return, so both
            // calls must stay paired around the body.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window GetStandardWrappingQuestions");
            QuestionGroupList quesgrlist = new QuestionGroupList();
            XmlDocument xdoc = new XmlDocument();
            // LoadXml throws on malformed XML, and nothing here catches it, so a bad string
            // reaches the caller before any question is built.
            xdoc.LoadXml(windowserialization);

            // Invariant culture is the default for parsing floats. It is only replaced when a
            // CultureInfo attribute is found and names a culture that can be created.
            System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            // Here the culture is read from the first child of the document element.
            // LoadSerialization instead reads it from the window node itself.
            XmlNode windowNode = xdoc.DocumentElement.FirstChild;
            // A missing first child, a child without attributes, or an unknown culture name all
            // throw inside this try, and the empty catch leaves format as the invariant culture.
            try
            {
                for (int i = 0; i < windowNode.Attributes.Count; i++)
                {
                    if (windowNode.Attributes[i].Name == "CultureInfo")
                    {
                        // The second argument, true, makes the culture use the user's overridden
                        // settings when it matches the current user culture.
                        format = new System.Globalization.CultureInfo(windowNode.Attributes[i].Value, true);
                    }
                }
            }
            catch
            {
                // No Culture Info.
            }

            // Only a direct "wrapping" child of the document element is read. Without it, or
            // without its "questiongroups" child, the method returns an empty list.
            XmlNode wrappings = xdoc.DocumentElement.SelectSingleNode("wrapping");
            if (wrappings != null)
            {
                XmlNode questiongroupsnode = wrappings.SelectSingleNode("questiongroups");
                if (questiongroupsnode != null)
                {
                    // Each child node under questiongroups becomes one QuestionGroup. Groups carry
                    // only a name here: no id or other group data is read.
                    foreach (XmlNode questiongrpnode in questiongroupsnode.ChildNodes)
                    {
                        XmlNode namenode = questiongrpnode.SelectSingleNode("name");
                        // When the "name" child is missing, this placeholder becomes both
                        // BackendName and Name, so the group is still added and can be recognised
                        // in the list.
                        string backendname = "UNKNOWN - error";
                        if (namenode != null)
                            backendname = namenode.Attributes["Value"].Value;
                        // start QuestionGroups
                        QuestionGroup quesgrp = new QuestionGroup();
                        quesgrp.BackendName = backendname;
                        quesgrp.Name = backendname;
                        // start Questions
                        XmlNode questionsnode = questiongrpnode.SelectSingleNode("questions");
                        // The group is added to the result before its questions are read.
                        // Questions added to quesgrp.Questions later still appear in the list
                        // through the same object.
                        quesgrlist.Add(quesgrp);

                        if (questionsnode != null)
                        {
                            #region "LOAD QUESTIONS"
                            foreach (XmlNode questionnode in questionsnode.ChildNodes)
                            {
                                // Every child element below is optional. A missing one leaves the
                                // Question's own default, except for DisplayName and BackendName,
                                // which get fallbacks.
                                Question ques = new Question();
                                namenode = questionnode.SelectSingleNode("id");
                                if( namenode != null )
                                    ques.QuestionID = new Guid(GetAttrValue(namenode, 0));
                                namenode = questionnode.SelectSingleNode("displayname");
                                if (namenode != null)
                                    ques.DisplayName = GetAttrValue(namenode, 0);
                                else
                                    ques.DisplayName = "Unknown";
                                namenode = questionnode.SelectSingleNode("backendname");
                                if (namenode != null)
                                    ques.BackendName = GetAttrValue(namenode, 0);
                                else
                                    ques.BackendName = ques.DisplayName;
                                namenode = questionnode.SelectSingleNode("answeredby");
                                if (namenode != null)
                                    ques.AnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(namenode, 0));
                                namenode = questionnode.SelectSingleNode("locked");
                                if (namenode != null)
                                    ques.Locked = Convert.ToBoolean(GetAttrValue(namenode, 0));
                                // start SyncWhenStacking
                                namenode = questionnode.SelectSingleNode("syncwhenstacking");
                                if (namenode != null)
                                    ques.SyncWhenStacking = bool.Parse(GetAttrValue(namenode, 0));
                                // end SyncWhenStacking
                                namenode = questionnode.SelectSingleNode("stoptype");
                                if (namenode != null)
                                    ques.StopType = (StopTypeEnum)Convert.ToInt32(GetAttrValue(namenode, 0));
                                namenode = questionnode.SelectSingleNode("visible");
                                if (namenode != null)
                                    ques.Visible = Convert.ToBoolean(GetAttrValue(namenode, 0));
                                namenode = questionnode.SelectSingleNode("currentfloatvalue");
                                if (namenode != null)
                                    ques.CurrentFloatValue = (float)Convert.ToDouble(GetAttrValue(namenode, 0), format);
                                namenode = questionnode.SelectSingleNode("currentstringvalue");
                                if (namenode != null)
                                    ques.CurrentStringValue = GetAttrValue(namenode, 0);
                                namenode = questionnode.SelectSingleNode("currentanswerid");
                                // Guid.Empty stands for "no current answer". A missing element, or
                                // one holding the empty GUID, skips the answer lookup below.
                                Guid answerid = Guid.Empty;
                                if (namenode != null)
                                    answerid = new Guid(GetAttrValue(namenode, 0));
                                if (answerid != Guid.Empty)
                                {
                                    namenode = questionnode.SelectSingleNode("answername");
                                    String currentanswername = "";
                                    if (namenode != null)
                                        currentanswername = GetAttrValue(namenode, 0);

                                    // if the answers have changed the current answer may not be available..
                                    foreach (Answer answer in ques.Answers)
                                        if (answer.ID == answerid)
                                        {
                                            // Only an answer whose ID equals the stored id is made
                                            // current, marked as answered by code. If none
                                            // matches, the question is still added without a
                                            // current answer.
                                            ques.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Code);
                                            break;
                                        }
                                }
                                quesgrp.Questions.Add(ques);
                                #endregion
                            }
                        }
                    }
                }
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
            return quesgrlist;
        }


        /// <summary>
        /// Marked obsolete with error set to true, so any call to it fails to compile. The body
        /// only returns an empty string.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public sealed override string GetVSAScript(ref int Counter, ref StringBuilder sbFunctions)
        {
            return String.Empty;
        }

        /// <summary>
        /// Same as the overload above: compiling a call is an error, and at run time it returns an
        /// empty string.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public sealed override string GetVSAScript(ref int Counter, Translator oTranslator, ref StringBuilder sbFunctions)
        {
            // No Longer used
            return String.Empty;
        }
        #endregion

        /// <summary>
        /// Convenience overload that passes no preferences (replaced by an empty list in the full
        /// overload), marks the load as not an EDI import, and loads grilles.
        /// </summary>
        public static string LoadSerialization(ref AWindow window, XmlNode node, bool CheckPKUpdate, IDataAccess odataaccess, AWindowset ParentWindowset)
        {
            return LoadSerialization(ref window, node, CheckPKUpdate, odataaccess, ParentWindowset, null, false, true);
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="window">The window.</param>
        /// <param name="node">The node.</param>
        /// <param name="CheckPKUpdate">if set to <c>true</c> [check PK update].</param>
        /// <param name="odataaccess">The odataaccess.</param>
        /// <param name="ParentWindowset">The parent windowset.</param>
        /// <param name="oPrefs">The preferences list.</param>
        /// <param name="bEDIImport">whether this is an EDI import</param>
        /// <param name="LoadGrilles">flag that indicates whether to load grilles.</param>
        /// <returns>System.String.</returns>
        public static string LoadSerialization(ref AWindow window, XmlNode node, bool CheckPKUpdate, IDataAccess odataaccess,
            AWindowset ParentWindowset, clsPreferencesList oPrefs, bool bEDIImport, bool LoadGrilles)
        {
            // Null preferences become an empty list, so every later step receives a non-null list.
            if (oPrefs == null)
                oPrefs = new clsPreferencesList();

            // Because window is passed by ref, a window fetched from data access here is written
            // back to the caller's variable. The subunit loop relies on this to collect each
            // loaded subunit.
            if (window == null) // window might have been set by passing it in, if not get it
                window = GetWindowFromDataAccess(node, odataaccess, ParentWindowset);

            // load the serialization and return any pk conversion errors encountered during the process
            return window.LoadSerialization(node, CheckPKUpdate, oPrefs, bEDIImport, LoadGrilles);
        }

        /// <summary>
        /// Chooses how to obtain a blank window. Without a "templates" element, the window comes
        /// from GetWindow using only the wid and the parent windowset. With one, a
        /// WindowTemplateCombo is built from its attributes and passed as well.
        /// </summary>
        public static AWindow GetWindowFromDataAccess(XmlNode node, IDataAccess dataAccess, AWindowset parentWindowset)
        {
            // When there is no "wid" element, the id passed to GetWindow stays 0.
            int wid = 0;
            XmlNode widNode = node.SelectSingleNode("wid");
            if (widNode != null)
            {
                wid = Convert.ToInt32(GetAttrValue(widNode, 0));
            }

            XmlNode templates = node.SelectSingleNode("templates");
            if (templates == null)
            {
                return (AWindow)dataAccess.GetWindow(wid, parentWindowset);
            }

            // The series, producttype, baseproducttype, productconfiguration and shape attributes
            // are read without null checks, so a templates element must carry all five.
            XmlNode xNode = templates.Attributes.GetNamedItem("series");
            int seriesid = Convert.ToInt32(xNode.Value);
            xNode = templates.Attributes.GetNamedItem("producttype");
            ProductTypes producttype = (ProductTypes)Convert.ToInt32(xNode.Value);
            xNode = templates.Attributes.GetNamedItem("baseproducttype");
            ProductTypes baseproducttype = (ProductTypes)Convert.ToInt32(xNode.Value);
            xNode = templates.Attributes.GetNamedItem("productconfiguration");
            ProductConfigurations productconfig = (ProductConfigurations)Convert.ToInt32(xNode.Value);
            xNode = templates.Attributes.GetNamedItem("shape");
            WindowTypes shape = (WindowTypes)Convert.ToInt32(xNode.Value);
            List<SubUnitTypes> splitList = new List<SubUnitTypes>();

            // Each "subunittype" child of "splitlist" is added in document order. A missing
            // splitlist gives an empty list, not null.
            XmlNode splitlistnode = templates.SelectSingleNode("splitlist");
            if (splitlistnode != null)
            {
                foreach (XmlNode splittypenode in splitlistnode.SelectNodes("subunittype"))
                {
                    splitList.Add((SubUnitTypes)Convert.ToInt32(GetAttrValue(splittypenode, 0)));
                }
            }
            WindowTemplateCombo oTemplateCombo = null;

            // The subunittype attribute is optional. Whether it is present decides which
            // WindowTemplateCombo constructor is used, with or without the unit type.
            xNode = templates.Attributes.GetNamedItem("subunittype");
            if (xNode == null)
            {
                oTemplateCombo = new WindowTemplateCombo(seriesid, producttype, shape, baseproducttype, productconfig, splitList);
            }
            else
            {
                SubUnitTypes unittype = (SubUnitTypes)Convert.ToInt32(xNode.Value);
                oTemplateCombo = new WindowTemplateCombo(seriesid, producttype, shape, baseproducttype, productconfig, unittype, splitList);
            }

            return (AWindow)dataAccess.GetWindow(wid, parentWindowset, oTemplateCombo);
        }

        /// <summary>
        /// Parses the string and treats the document element itself as the window node, including
        /// its CultureInfo attribute.
        /// </summary>
        public sealed override string LoadSerialization(string windowserialization, bool CheckPKUpdate)
        {
            XmlDocument xdoc = new XmlDocument();
            xdoc.LoadXml(windowserialization);

            return LoadSerialization(xdoc.DocumentElement, CheckPKUpdate);
        }

        /// <summary>
        /// Loads the window serialization and returns null if
        /// the data was successful written
        /// returns a string with all errors that occurred during write.
        /// </summary>
        /// <param name="windownode">
        /// The window node.
        /// </param>
        /// <param name="CheckPKUpdate">
        /// The check PK Update.
        /// </param>
        public sealed override string LoadSerialization(XmlNode windownode, bool CheckPKUpdate)
        {
            // Defaults: no preferences, not an EDI import, and grilles are loaded.
            return LoadSerialization(windownode, CheckPKUpdate, null, false, true);
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="windownode">The windownode.</param>
        /// <param name="CheckPKUpdate">if set to <c>true</c> [check PK update].</param>
        /// <param name="oPrefs">The preferences list.</param>
        /// <param name="bEDIImport">whether this is an EDI import</param>
        /// <param name="LoadGrilles">flag that indicates whether to load grilles.</param>
        /// <returns>Exception string, if there is an exception.</returns>
        public sealed override string LoadSerialization(XmlNode windownode, bool CheckPKUpdate, clsPreferencesList oPrefs, bool bEDIImport, bool LoadGrilles)
        {
            // Paired with EndDebugTrace at the end of the method.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window LoadSerialization");

            XmlNode xAttrNode;
            if (oPrefs == null)
                oPrefs = new clsPreferencesList();

            System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            // Attributes is null for nodes that are not elements, so this check keeps the culture
            // lookup from throwing on such nodes.
            if (windownode.Attributes != null)
            {

                xAttrNode = windownode.Attributes.GetNamedItem("CultureInfo");

                if (xAttrNode != null)
                    format = new System.Globalization.CultureInfo(xAttrNode.Value, true);
            }

            XmlNode xn;
            Guid gid = Guid.Empty;
            // errors gathers structured conversion problems that become XML at the end. sbRetValue
            // gathers the text returned by subunit loads and by libraryobject.
            PKConversionErrorList errors = new PKConversionErrorList();
            PKConversionErrors errtype;
            StringBuilder sbRetValue = new StringBuilder();

            // For windowtype, producttype, subunittype, baseproducttype and productconfiguration,
            // a missing element resets the field to NotSet or NotSpecified on a normal load.
            // During an EDI import the current value is kept instead.
            xAttrNode = windownode.SelectSingleNode("windowtype");
            if (xAttrNode != null)
            {
                m_iShape = (WindowTypes)Convert.ToInt32(GetAttrValue(xAttrNode, 0));
            }
            else
            {
                if (!bEDIImport)
                    m_iShape = WindowTypes.NotSet;
            }

            xAttrNode = windownode.SelectSingleNode("producttype");
            if (xAttrNode != null)
            {
                m_iProductType = (ProductTypes)Convert.ToInt32(GetAttrValue(xAttrNode, 0));
            }
            else
            {
                if (!bEDIImport)
                    m_iProductType = ProductTypes.NotSpecified;
            }

            // seriesid has no reset branch, so a missing element always leaves the current series
            // id in place, EDI import or not.
            xAttrNode = windownode.SelectSingleNode("seriesid");
            if (xAttrNode != null)
            {
                m_iSeriesID = Convert.ToInt32(GetAttrValue(xAttrNode, 0));
            }

            xAttrNode = windownode.SelectSingleNode("subunittype");
            if (xAttrNode != null)
            {
                m_iSubUnitType = (SubUnitTypes)Convert.ToInt32(GetAttrValue(xAttrNode, 0));
            }
            else
            {
                if (!bEDIImport)
                    m_iSubUnitType = SubUnitTypes.NotSpecified;
            }

            xAttrNode = windownode.SelectSingleNode("baseproducttype");
            if (xAttrNode != null)
            {
                m_iBaseProductType = (ProductTypes)Convert.ToInt32(GetAttrValue(xAttrNode, 0));
            }
            else
            {
                if (!bEDIImport)
                    m_iBaseProductType = ProductTypes.NotSpecified;
            }

            xAttrNode = windownode.SelectSingleNode("productconfiguration");
            if (xAttrNode != null)
            {
                m_iProductConfiguration = (ProductConfigurations)Convert.ToInt32(GetAttrValue(xAttrNode, 0));
            }
            else
            {
                if (!bEDIImport)
                    m_iProductConfiguration = ProductConfigurations.NotSpecified;
            }

            // Below are from Json Load, but we also support Translator EDI Load in here
            if (m_LoadedFromTemplate)
            {
                List<SubUnitTypes> splitList = new List<SubUnitTypes>();

                // Try To Read stuff from the XML if it is there
                xAttrNode = windownode.SelectSingleNode("splitlist");
                if (xAttrNode != null)
                {
                    foreach (XmlNode splittypenode in xAttrNode.SelectNodes("subunittype"))
                    {
                        splitList.Add((SubUnitTypes)Convert.ToInt32(GetAttrValue(splittypenode, 0)));
                    }
                }
                var oTemplateCombo = new WindowTemplateCombo(m_iSeriesID, m_iProductType, m_iShape, m_iBaseProductType, m_iProductConfiguration, m_iSubUnitType, splitList);
                // The combo gets the same split list that GetWindowFromDataAccess builds, here
                // read from a "splitlist" child of the window node itself. It is then passed to
                // Transform along with true.
                this.Transform(oTemplateCombo, true);                   
            }

            xAttrNode = windownode.SelectSingleNode("windowlocation");
            if (xAttrNode != null)
            {
                m_iLocation = (StandardWindowLocations)Convert.ToInt32(GetAttrValue(xAttrNode, 0));
            }

            xAttrNode = windownode.SelectSingleNode("subunitshownseparate");
            if (xAttrNode != null)
            {
                m_SubUnitShownSeparate = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));
            }

            xAttrNode = windownode.SelectSingleNode("subunitname");
            if (xAttrNode != null)
            {
                // The subunit name also seeds SubUnitDisplayName. A later "subunitdisplayname"
                // element overrides it. For example, subunitname "A" with no display name element
                // gives a display name of "A".
                m_sSubUnitName = GetAttrValue(xAttrNode, 0);
                SubUnitDisplayName = m_sSubUnitName;
            }

            xAttrNode = windownode.SelectSingleNode("subunitdisplayname");
            if (xAttrNode != null)
            {
                SubUnitDisplayName = GetAttrValue(xAttrNode, 0);
            }

            xAttrNode = windownode.SelectSingleNode("stickywidth");
            if (xAttrNode != null)
            {
                bStickyWidth = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));
            }

            // A missing id gives Guid.Empty on a normal load, but a new random GUID on an EDI
            // import. BackendID follows the same rule just below.
            xAttrNode = windownode.SelectSingleNode("id");
            gid = Guid.Empty;
            if (xAttrNode != null)
                gid = new Guid(GetAttrValue(xAttrNode, 0));
            else if (bEDIImport)
                gid = Guid.NewGuid();
            ID = gid;
            
            xAttrNode = windownode.SelectSingleNode("BackendID");
            gid = Guid.Empty;
            if (xAttrNode != null)
                gid = new Guid(GetAttrValue(xAttrNode, 0));
            else if (bEDIImport)
                gid = Guid.NewGuid();
            BackendID = gid;

            xAttrNode = windownode.SelectSingleNode("startx");
            if (xAttrNode != null)
                fStartX = (float)Convert.ToDouble(GetAttrValue(xAttrNode, 0), format);

            xAttrNode = windownode.SelectSingleNode("shortdescription");
            if (xAttrNode != null)
                ShortDescription = GetAttrValue(xAttrNode, 0);

            xAttrNode = windownode.SelectSingleNode("longdescription");
            if (xAttrNode != null)
                LongDescription = GetAttrValue(xAttrNode, 0);

            // start SeqID
            xAttrNode = windownode.SelectSingleNode("seqid");
            // seqid is parsed from the element's inner text, not through GetAttrValue like its
            // neighbours. int.Parse throws if that text is not an integer.
            if (xAttrNode != null)
                m_iSeqID = int.Parse(xAttrNode.InnerText);
            // end SeqID

            xAttrNode = windownode.SelectSingleNode("starty");
            if (xAttrNode != null)
                fStartY = (float)Convert.ToDouble(GetAttrValue(xAttrNode, 0), format);

            xAttrNode = windownode.SelectSingleNode("visualindicator");
            if (xAttrNode != null)
                VisualIndicator = GetAttrValue(xAttrNode, 0);

            xAttrNode = windownode.SelectSingleNode("custom");
            if (xAttrNode != null)
                Custom = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("showstartxindec");
            if (xAttrNode != null)
                ShowStartXInDec = bool.Parse(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("assemblytype");
            if (xAttrNode != null)
                assemblyType = (AssemblyTypes)Convert.ToInt32(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("facing");
            if (xAttrNode != null)
                facing = (FacingTypes)Convert.ToInt32(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("showfacing");
            if (xAttrNode != null)
                ShowFacing = bool.Parse(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("isstandard");
            if (xAttrNode != null)
                IsStandard = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("custommulling");
            if (xAttrNode != null)
                CustomMulling = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));


            xAttrNode = windownode.SelectSingleNode("customunittype");
            if (xAttrNode != null)
                CustomUnitType = GetAttrValue(xAttrNode, 0);


            xAttrNode = windownode.SelectSingleNode("productline");
            if (xAttrNode != null)
                ProductLine = GetAttrValue(xAttrNode, 0);

            xAttrNode = windownode.SelectSingleNode("wrapunitseparately");
            if (xAttrNode != null)
                WrapUnitSeparately = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("numberofunits");
            if (xAttrNode != null)
                this.numberofunits = Convert.ToInt32(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("allwaysmirror");
            if (xAttrNode != null)
                bAllwaysMirror = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("ApplyImageQuestionVisible");
            if (xAttrNode != null)
                ApplyImageQuestionVisible = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));

            // The applied image is expected as a CDATA section that is the element's first child.
            // Any other content, or a false result from LoadAppliedImageSerialization, adds an
            // error-level conversion entry, but the load carries on.
            xAttrNode = windownode.SelectSingleNode("AppliedImage");
            if (xAttrNode != null)
            {
                bool bAppliedImageLoaded = false;

                XmlCDataSection cData = null;

                if (xAttrNode.ChildNodes.Count > 0 &&
                    xAttrNode.ChildNodes[0] is XmlCDataSection)
                {
                    cData = xAttrNode.ChildNodes[0] as XmlCDataSection;
                }

                if (cData != null && LoadAppliedImageSerialization(cData.Value))
                    bAppliedImageLoaded = true;

                if (!bAppliedImageLoaded)
                {
                    errtype = new PKConversionErrors()
                    {
                        ErrorMessage = WindowClassLibraryResources.Strings.FailedToLoadAppliedImage,
                        ObjectName = WindowClassLibraryResources.Strings.AppliedImageObjectName,
                        PKConversionError = PKConversionErrorsType.QuestionGroup,
                        PKConversionErrorLevel = PKConversionErrorLevels.Error
                    };
                    errors.Add(errtype);
                }
            }

            xAttrNode = windownode.SelectSingleNode("AppliedImagePath");
            if (xAttrNode != null)
                AppliedImagePath = GetAttrValue(xAttrNode, 0);

            // get the subunits
            xn = windownode.SelectSingleNode("subunits");
            if (xn != null)
            {
                // Each subunit starts with a null window, so the static overload fetches it from
                // data access using the subunit's own wid and templates. It then fills the window
                // recursively with the same flags and preferences. The subunit's returned text,
                // including its error XML, is appended to sbRetValue.
                foreach (XmlNode windowsn in xn.SelectNodes("window"))
                {
                    AWindow window = null;
                    sbRetValue.Append(LoadSerialization(ref window, windowsn, CheckPKUpdate, odataaccess, oParentWindowset, oPrefs, bEDIImport, LoadGrilles));
                    m_SubUnits.Add(window);
                }
            }

            // get the grid prositions
            xn = windownode.SelectSingleNode("gridpositions");
            if (xn != null)
            {
                foreach (XmlNode gpsn in xn.ChildNodes)
                {
                    // Missing col or row elements leave that GridPosition member at its default
                    // value.
                    GridPosition gp = new GridPosition();
                    xAttrNode = gpsn.SelectSingleNode("col");
                    if (xAttrNode != null)
                        gp.Column = Convert.ToInt32(GetAttrValue(xAttrNode, 0));
                    xAttrNode = gpsn.SelectSingleNode("row");
                    if (xAttrNode != null)
                        gp.Row = Convert.ToInt32(GetAttrValue(xAttrNode, 0));
                    gridpositions.Add(gp);
                }
            }

            // get the dimensions
            xn = windownode.SelectSingleNode("dimensions");
            if (xn != null)
            {
                foreach (XmlNode qsn in xn.ChildNodes)
                {
                    // gid is reset for every dimension node. A node without an id therefore looks
                    // up Guid.Empty, not the previous node's id.
                    gid = Guid.Empty;
                    xAttrNode = qsn.SelectSingleNode("id");
                    if (xAttrNode != null)
                        gid = new Guid(GetAttrValue(xAttrNode, 0));
                    string backendname = "";
                    xAttrNode = qsn.SelectSingleNode("backendname");
                    if (xAttrNode != null)
                        backendname = GetAttrValue(xAttrNode, 0);

                    Dimension d = null;
                    // Dimensions are matched by id first and by backend name only when the id
                    // finds nothing. A node that matches neither is skipped without any error.
                    d = dimensions[gid];

                    if (d == null)
                        if (backendname != null && backendname != "")
                            if (backendname != null && backendname != "")
                                d = dimensions[backendname];


                    if (d != null)
                    {
                        xAttrNode = qsn.SelectSingleNode("answeredby");
                        if (xAttrNode != null)
                            d.AnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(xAttrNode, 0));

                        xAttrNode = qsn.SelectSingleNode("currentanswerid");
                        Guid anid = Guid.Empty;
                        if (xAttrNode != null)
                            anid = new Guid(GetAttrValue(xAttrNode, 0));
                        // The current answer is chosen by id among the dimension's existing
                        // answers. An id with no match leaves CurrentAnswer unchanged.
                        if (anid != Guid.Empty)
                        {
                            foreach (Answer a in d.Answers)
                                if (a.ID == anid)
                                {
                                    d.CurrentAnswer = a;
                                    break;
                                }
                        }

                        xAttrNode = qsn.SelectSingleNode("edivalue");
                        if (xAttrNode != null)
                        {
                            // This test uses the dimension's QuestionType as it was before this
                            // node is read, because the "questiontype" element is applied further
                            // down.
                            if (d.QuestionType == QuestionTypes.MultiChoiceText)
                            {
                                string ediValue = GetAttrValue(xAttrNode, 0);
                                // Lets do a quick lookup here
                                Answer answ = d.Answers[ediValue];
                                // The answer is looked up by the EDI text. When found, it becomes
                                // the current answer and its FloatValue becomes the dimension's
                                // Value.
                                if (answ != null)
                                {
                                    d.CurrentAnswer = answ;
                                    // This should clean up problem where answers changes.
                                    d.Value = answ.FloatValue;
                                }
                                else if (((ParadigmPlusAppConfig)libraryobject.ParadigmPlusAppConfig).DisplayPKUpdateUnansweredErrors &
                                        CheckPKUpdate && !(d.HasDefaultAnswer()))
                                {
                                    // Answer no longer exists..so post update error in PK Update error control.
                                    errtype = new PKConversionErrors();
                                    errtype.ErrorMessage = String.Format(WindowClassLibraryResources.Strings.NoDefaultAnswerForQuestion, backendname);
                                    errtype.ObjectName = ediValue;
                                    errtype.PKConversionError = PKConversionErrorsType.Question;
                                    errtype.PKConversionErrorLevel = PKConversionErrorLevels.Error;
                                    errors.Add(errtype);
                                } 
                                else
                                {
                                    // Answer no longer exists..so post update error in PK Update error control.
                                    errtype = new PKConversionErrors();
                                    errtype.ErrorMessage = String.Format(WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, ediValue, backendname);
                                    errtype.ObjectName = ediValue;
                                    errtype.PKConversionError = PKConversionErrorsType.Question;
                                    errtype.PKConversionErrorLevel = PKConversionErrorLevels.Warning;
                                    errors.Add(errtype);
                                }
                            }
                            else
                            {
                                // For other question types, the EDI value is treated as a number
                                // parsed with the load culture.
                                d.Value =
                                    (float)Convert.ToDouble(GetAttrValue(xAttrNode, 0), format);
                            }
                        }

                        xAttrNode = qsn.SelectSingleNode("commonlocked");
                        if (xAttrNode != null)
                            d.CommonLocked = (CommonLock)Convert.ToInt32(GetAttrValue(xAttrNode, 0));

                        xAttrNode = qsn.SelectSingleNode("commonlogicvalue");
                        if (xAttrNode != null)
                            d.CommonLogicValue = (CommonLogicValues)Convert.ToInt32(GetAttrValue(xAttrNode, 0));

                        xAttrNode = qsn.SelectSingleNode("syncwhenstacking");
                        if (xAttrNode != null)
                            d.SyncWhenStacking = bool.Parse(GetAttrValue(xAttrNode, 0));

                        xAttrNode = qsn.SelectSingleNode("locked");
                        if (xAttrNode != null)
                            d.Locked = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));

                        // "value" is applied after "edivalue". When both elements are present, the
                        // dimension ends up with this value, not the one taken from the EDI
                        // answer.
                        xAttrNode = qsn.SelectSingleNode("value");
                        if (xAttrNode != null)
                            d.Value = (float)Convert.ToDouble(GetAttrValue(xAttrNode, 0), format);

                        xAttrNode = qsn.SelectSingleNode("CompareValueTolerance");
                        if (xAttrNode != null)
                            d.CompareValueTolerance = (float)Convert.ToDouble(GetAttrValue(xAttrNode, 0), format);

                        xAttrNode = qsn.SelectSingleNode("questiontype");
                        if (xAttrNode != null)
                            d.QuestionType = (QuestionTypes)Convert.ToInt32(GetAttrValue(xAttrNode, 0));

                        xAttrNode = qsn.SelectSingleNode("visible");
                        if (xAttrNode != null)
                            d.Visible = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));

                        xAttrNode = qsn.SelectSingleNode("stoptype");
                        if (xAttrNode != null)
                            d.StopType = (StopTypeEnum)Convert.ToInt32(GetAttrValue(xAttrNode, 0));

                        xAttrNode = qsn.SelectSingleNode("ShowAlternateUOM");
                        if (xAttrNode != null)
                            d.ShowAlternateUOM = Convert.ToBoolean(GetAttrValue(xAttrNode, 0));
                    }
                }
            }

            // PreviousBox is built from the start position just read and the current Width and
            // Height, after dimensions have been applied.
            PreviousBox = new ZALDETIARectangleF(fStartX, fStartY, Width, Height);

            // question groups
            LoadQuestionGroups(windownode.SelectSingleNode("questiongroups"), questionGroups, this, libraryobject, errors, CheckPKUpdate, oPrefs, format);

            // get the glasses
            xn = windownode.SelectSingleNode("glasses");
            // The glass list is replaced before reading, so glasses the window held before are
            // dropped even when the XML has no "glasses" element.
            glglass = new GlassList();
            if (xn != null)
            {
                // iterate through glasses
                foreach (XmlNode gln in xn.ChildNodes)
                {
                    Glass gl = new Glass();
                    // The app config is given to each Glass before its own LoadSerialization runs,
                    // and only when both libraryobject and its config exist.
                    if (libraryobject != null && libraryobject.ParadigmPlusAppConfig != null)
                        gl.AppConfig = (ParadigmPlusAppConfig)libraryobject.ParadigmPlusAppConfig;

                    // load gl's serialization...
                    gl.LoadSerialization(gln);

                    // add the glass...
                    glglass.Add(gl);
                }
            }

            // Stained glass is created only when the element exists and is loaded from its inner
            // XML. Without the element, any existing stained glass is cleared to null.
            xn = windownode.SelectSingleNode("stainedglass");
            if (xn != null)
            {
                // If the window does not have any Stained Glass we dont need to create that object
                oStainedGlass = new StainedGlass();
                oStainedGlass.LoadSerialization(xn.InnerXml);
            }
            else
            {
                oStainedGlass = null;
            }

            if (LoadGrilles)
            {
                // Grille errors are collected in a separate list and then appended, so errors from
                // the grille app come before errors from the grille pattern.
                PKConversionErrorList grillePKErrors = new PKConversionErrorList();
                LoadGrilleApp(windownode, this, true, bEDIImport, format, oPrefs, grillePKErrors, CheckPKUpdate);
                errors.AddRange(grillePKErrors);
            }

            if (LoadGrilles)
            {
                PKConversionErrorList grilleGroupPKErrors = new PKConversionErrorList();
                LoadGrillePattern(windownode, this, true, bEDIImport, format, oPrefs, grilleGroupPKErrors, CheckPKUpdate);
                errors.AddRange(grilleGroupPKErrors);
            }

            // The grille answered-by values are set after both grille loads, so they are what
            // remains even if those loads change them.
            xAttrNode = windownode.SelectSingleNode("grilleappansweredby");
            if (xAttrNode != null)
                GrilleAppAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(xAttrNode, 0));

            xAttrNode = windownode.SelectSingleNode("grillepatternansweredby");
            if (xAttrNode != null)
                GrillePatternAnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(xAttrNode, 0));

            // libraryobject is called twice with the window node. The string overload's result
            // goes into the returned text, and the parameter overload's errors join the structured
            // list.
            sbRetValue.Append(libraryobject.LoadWindowPKSerialization(this, windownode));
            errors.AddRange(libraryobject.LoadWindowPKSerialization(this, new PKLoadSerializationParams(windownode, CheckPKUpdate, oPrefs)));

            WindowClassLibTraceHelper.EndDebugTrace(this);

            // return the errors that occurred during the process to the caller
            return WindowGroup.GeneratePKVersionXML(errors) + sbRetValue.ToString();
        }

        /// <summary>
        /// Matches each serialized question group to an existing group in questionGroups and loads
        /// its questions into it. Group nodes that match nothing are reported when checkPKUpdate is
        /// set. The ids and backend names of matched groups and of loaded questions are collected
        /// so that CheckForNewQuestionsAndGroups can report items with no counterpart in the XML.
        /// </summary>
        internal static void LoadQuestionGroups(XmlNode questionGroupsNode, QuestionGroupList questionGroups, ITrackQuestionChanges2 changeTracker,
                                           MIREVELLibrary libraryobject, PKConversionErrorList errors, bool checkPKUpdate, clsPreferencesList prefs, System.IFormatProvider format)
        {
            var backEndQGs = new List<KeyValuePair<Guid, String>>();
            var backEndQs = new List<KeyValuePair<Guid, String>>();
            if (questionGroupsNode != null)
            {
                foreach (XmlNode questiongrpsn in questionGroupsNode.ChildNodes)
                {
                    Guid qgGuidId = Guid.Empty;
                    XmlNode qgQuestionsNode = null;
                    string qgName = null;
                    // Only element children are considered, so whitespace and comment nodes are
                    // ignored. If an element name repeats, the last one wins. The "name" and "id"
                    // elements must carry a Value attribute.
                    foreach (XmlNode qgItemNode in questiongrpsn.ChildNodes)
                    {
                        if (qgItemNode.NodeType == XmlNodeType.Element)
                        {
                            switch (qgItemNode.Name)
                            {
                                case "name":
                                    qgName = qgItemNode.Attributes["Value"].Value;
                                    break;
                                case "id":
                                    qgGuidId = new Guid(qgItemNode.Attributes["Value"].Value);
                                    break;
                                case "questions":
                                    qgQuestionsNode = qgItemNode;
                                    break;
                            }
                        }

                    }
                    // see if we have a question group with this backend name
                    QuestionGroup qg = questionGroups[qgGuidId];
                    if (qg == null)
                        qg = questionGroups[qgName];

                    bool groupFound = (qg != null);

                    // if we found this group then load the questions under it...
                    if (groupFound)
                    {
                        backEndQGs.Add(new KeyValuePair<Guid, String>(qg.ID, qg.BackendName));
                        // backEndQs is shared by every group, so after the loop it holds the
                        // questions loaded across all matched groups for the final new-item check.
                        LoadQuestions(qgQuestionsNode, qg.Questions, changeTracker, libraryobject, errors, checkPKUpdate, prefs, format, backEndQs, false, true);
                    }

                    // if this group has been removed tell the user
                    if (checkPKUpdate && !groupFound)
                    {
                        PKConversionErrors errtype = new PKConversionErrors();
                        errtype.ErrorMessage = String.Format(WindowClassLibraryResources.Strings.QuestionGroupHasBeenRemoved, qgName);
                        errtype.ObjectName = qgName;
                        errtype.PKConversionError = PKConversionErrorsType.QuestionGroup;
                        errtype.PKConversionErrorLevel = PKConversionErrorLevels.Warning;
                        errors.Add(errtype);
                    }
                }

            }
            // check for new groups and questions
            if (checkPKUpdate)
                CheckForNewQuestionsAndGroups(questionGroups, backEndQGs, backEndQs, errors);

        }
        #endregion
    }
}
