/*
 * Turns a window group into an XML string and parses one back. GetSerialization writes a
 * windowgroup root element into a StringBuilder through an XmlWriter, in this order: header
 * attributes, group-level settings, mulls, dimensions, each windowset and subunit, the mulled
 * groupings written by the recursive GenerateWindowGroupingXML, and finally PK content from the
 * library object. Two flags from the serialization parameters control the output: in hash-code
 * mode IDs and version attributes are dropped, and in stock-unit hashing mode the group-level
 * settings are dropped. Grouping and BOM recalculation run partway through the write, after
 * subunits and before the groupings. The LoadSerialization overloads fill in defaults and parse
 * the string into an XmlDocument.
 */
using System;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using TraceTool;
namespace WeltaRia
{
    public partial class WindowGroup : AWindowGroup 
    {
        /// <summary>
        /// this is the interesting function that creates serialization
        /// for the unit drawings on the client side. The window producer 
        /// wants an XML string that represents the windowgroup object,and this 
        /// function does that.
        /// </summary>
        /// <param name="lookAtWrapUnitSeparately"></param>
        /// <param name="recalculateGrouping"></param>
        /// <param name="pkVersion"></param>
        /// <param name="serParams"></param>
        /// <returns></returns>
        public sealed override string GetSerialization(bool lookAtWrapUnitSeparately, bool recalculateGrouping, int pkVersion, PKSerializationParams serParams)
        {
            // Opens a trace scope that is closed by EndDebugTrace just before the return.
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GetSerialization");
            System.Text.StringBuilder soOutput = new StringBuilder();
            // bProd is true when the output feeds a hash code and removes ids and version
            // attributes. bStock is the inverse of ForStockUnitHashing and gates group-level
            // settings. For example, ForHashCode=true and ForStockUnitHashing=false gives
            // bProd=true and bStock=true: no Version, PKVersion or ID, but every stock element is
            // still written.
            bool bProd = serParams.ForHashCode,
                bStock = !serParams.ForStockUnitHashing;
            // The writer appends to soOutput, and that buffer is only complete after the Flush
            // further down.
            System.Xml.XmlWriter writer
                = System.Xml.XmlWriter.Create(soOutput, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("windowgroup");
            // The format version is the literal 2 and is independent of pkVersion, which is
            // written as its own attribute.
            if (!bProd) writer.WriteAttributeString("Version", 2.ToString());
            if (!bProd) writer.WriteAttributeString("PKVersion", pkVersion.ToString());
                // The ID element needs both conditions: not in hash-code mode and the second
                // mulling pass enabled in the app config.
                if (!bProd && ParadigmPlusAppConfig.RunSecondPassForMullingGroups)
                {
                        writer.WriteStartElement("ID");
                        writer.WriteString(ID.ToString());
                        writer.WriteEndElement();
                }
            // Only a strictly positive angle is written, so zero and negative angles leave no
            // element. The single & evaluates both sides, but the result matches &&.
            if (RotationAngle > 0 & bStock)
            {
                writer.WriteStartElement("rotationangle");
                writer.WriteAttributeString("value", serParams.FloatToString(RotationAngle));
                writer.WriteEndElement();
            }
            // Null, empty and whitespace-only data are all skipped, yet a non-blank value is
            // written untrimmed.
            if ((ConfiguratorPostProcessData != null)
                    && (ConfiguratorPostProcessData.Trim().Length > 0)
                    & bStock)
            {
                writer.WriteStartElement("ConfiguratorPostProcessData");
                writer.WriteString(ConfiguratorPostProcessData);
                writer.WriteEndElement();
            }
            // The Original version is not written. StartYCalculationsMullGenerationPKManaged is
            // nested here, so it appears only when a non-Original version is written and the flag
            // is true, which means its text is always "True".
            if (bStock && m_eCalculateStartYsVersion != CalculateStartYsVersions.Original)
            {
                writer.WriteStartElement("CalculateStartYsVersion");
                writer.WriteString(((int)m_eCalculateStartYsVersion).ToString());
                writer.WriteEndElement();
                if (this.StartYCalculationsMullGenerationPKManaged)
                {
                    writer.WriteStartElement("StartYCalculationsMullGenerationPKManaged");
                    writer.WriteString(this.StartYCalculationsMullGenerationPKManaged.ToString());
                    writer.WriteEndElement();
                }
            }
            // Only the PKManaged workflow is written, as its integer enum value. Any other
            // workflow leaves no element.
            if (bStock && m_eMullingWorkflow == MullingWorkflows.PKManaged)
            {
                writer.WriteStartElement("MullingWorkflow");
                writer.WriteString(((int)m_eMullingWorkflow).ToString());
                writer.WriteEndElement();
            }
            // Written only when false. Convert.ToInt32(false) yields 0, so the element text is
            // always "0".
            if (bStock && !ShowWindowSetDimensionsFirstOnUXConfigurator)
            {
                writer.WriteStartElement("ShowWindowSetDimensionsFirstOnUXConfigurator");
                writer.WriteString(Convert.ToInt32(ShowWindowSetDimensionsFirstOnUXConfigurator).ToString());
                writer.WriteEndElement();
            }
            if (bStock)
            {
                // Write Config Width and Height
                float fOverallWidth = 0, fOverallHeight = 0;
                // The out values start at 0 and are overwritten by GetOverallDimensions. They are
                // formatted through serParams.FloatToString, like the other floats here.
                this.GetOverallDimensions(true, true, out fOverallWidth, out fOverallHeight);
                writer.WriteStartElement("ConfigurationWidth");
                writer.WriteString(serParams.FloatToString(fOverallWidth));
                writer.WriteEndElement();

                writer.WriteStartElement("ConfigurationHeight");
                writer.WriteString(serParams.FloatToString(fOverallHeight));
                writer.WriteEndElement();
            }
            // Mulls are written whatever bStock is, so they also reach stock-unit hashes.
            UnitConfigSerializationHelper.WriteMulls(writer, serParams, hmulls, true, this.ParadigmPlusAppConfig, libraryobject);
            // Written only when growing is off, so the attribute is always "False".
            if (!m_bGrowSize & bStock)
            {
                writer.WriteStartElement("growsize");
                writer.WriteAttributeString("Value", m_bGrowSize.ToString());
                writer.WriteEndElement();
            }
            // Each tip-to-tip flag is written only when it differs from the tested state. The
            // masonry, brick mould and RO flags appear only when false. The other flags appear
            // only when true, and the tip-to-tip type only when it is not None.
            if (bStock)
            {
                if (TipToTipVisible)
                {
                    writer.WriteStartElement("tiptotipvisible");
                    writer.WriteAttributeString("Value", TipToTipVisible.ToString());
                    writer.WriteEndElement();
                }
                if (eTipToTipType != TipToTipTypes.None)
                {
                    writer.WriteStartElement("tiptotiptype");
                    // The tip-to-tip type is stored as its integer enum value, not its name.
                    writer.WriteAttributeString("Value", Convert.ToInt32(eTipToTipType).ToString());
                    writer.WriteEndElement();
                }
                if (!bTipToTipMasonryVisible)
                {
                    writer.WriteStartElement("tiptotipmasonryvisible");
                    writer.WriteAttributeString("Value", bTipToTipMasonryVisible.ToString());
                    writer.WriteEndElement();
                }
                if (!bTipToTipBrickMouldVisible)
                {
                    writer.WriteStartElement("tiptotipbrickmouldvisible");
                    writer.WriteAttributeString("Value", bTipToTipBrickMouldVisible.ToString());
                    writer.WriteEndElement();
                }
                if (bTipToTipSashOpeningVisible)
                {
                    writer.WriteStartElement("tiptotipsashvisible");
                    writer.WriteAttributeString("Value", bTipToTipSashOpeningVisible.ToString());
                    writer.WriteEndElement();
                }
                if (bTipToTipGlassVisible)
                {
                    writer.WriteStartElement("tiptotipglassvisible");
                    writer.WriteAttributeString("Value", bTipToTipGlassVisible.ToString());
                    writer.WriteEndElement();
                }
                if (bTipToTipInsideJambVisible)
                {
                    writer.WriteStartElement("tiptotipinsidejambvisible");
                    writer.WriteAttributeString("Value", bTipToTipInsideJambVisible.ToString());
                    writer.WriteEndElement();
                }
                if (!bTipToTipROVisible)
                {
                    writer.WriteStartElement("tiptotiprovisible");
                    writer.WriteAttributeString("Value", bTipToTipROVisible.ToString());
                    writer.WriteEndElement();
                }
                if (bTipToTipScreenVisible)
                {
                    writer.WriteStartElement("TipToTipScreenVisible");
                    writer.WriteAttributeString("Value", bTipToTipScreenVisible.ToString());
                    writer.WriteEndElement();
                }
                if (bTipToTipGrilleVisible)
                {
                    writer.WriteStartElement("TipToTipGrilleVisible");
                    writer.WriteAttributeString("Value", bTipToTipGrilleVisible.ToString());
                    writer.WriteEndElement();
                }
                if (bTipToTipUpperSashOnlyVisible)
                {
                    writer.WriteStartElement("TipToTipUpperSashOnlyVisible");
                    writer.WriteAttributeString("Value", bTipToTipUpperSashOnlyVisible.ToString());
                    writer.WriteEndElement();
                }
                if (bTipToTipLowerSashOnlyVisible)
                {
                    writer.WriteStartElement("TipToTipLowerSashOnlyVisible");
                    writer.WriteAttributeString("Value", bTipToTipLowerSashOnlyVisible.ToString());
                    writer.WriteEndElement();
                }
                if (TipToTipCallSizeVisible)
                {
                    writer.WriteStartElement("TipToTipCallSizeVisible");
                    writer.WriteAttributeString("Value", TipToTipCallSizeVisible.ToString());
                    writer.WriteEndElement();
                }
                // Tip-to-tip dimensions are written at the WindowsetTipToTip level and only inside
                // the bStock block.
                UnitConfigSerializationHelper.WriteDimensions(writer, serParams, m_oTipToTipDimensions,
                    UnitConfigSerializationHelper.DimensionSerializationLevel.WindowsetTipToTip, libraryobject);
            }
            // Group dimensions are written at the Windowset level in every mode.
            UnitConfigSerializationHelper.WriteDimensions(writer, serParams, m_oDimensions,
                UnitConfigSerializationHelper.DimensionSerializationLevel.Windowset, libraryobject);
            // Each windowset writes its own child elements into this shared writer and inside this
            // wrapper.
            writer.WriteStartElement("windowsets");
            foreach (AWindowset soS in windowSets)
            {
                soS.GetSerialization(serParams, writer);
            }
            writer.WriteEndElement();
            // Subunits are skipped when the hash method excludes sub-units and recommendation
            // details, or when there are none. In either case no empty subunits wrapper is
            // emitted.
            if (serParams.StockUnitHashingMethod != ZALDETIA.CommonLibrary.StockUnits.StockUnitHashMethods.HashWithoutSubUnitsAndRecommendationDetails && SubUnits.Count > 0)
            {
                writer.WriteStartElement("subunits");
                foreach (AWindow aw in this.SubUnits)
                {
                    // The false argument is passed to every subunit's own serialization.
                    aw.GetSerialization(false, serParams, writer);
                }
                writer.WriteEndElement();
            }

            // This recalculation runs after the windowsets and subunits are already written but
            // before the groupings below. The groupings therefore use the fresh mullwindowgroup
            // result, while the earlier elements reflect the state before it.
            if (recalculateGrouping)
            {
                CalcMullWindowGroups(lookAtWrapUnitSeparately);
            }
            // if YES, then do BOM calculations...
            if (m_bGenerateBOM && recalculateGrouping)
            {
                // BOM calculation needs both m_bGenerateBOM and recalculateGrouping, so it never
                // runs when grouping is not recalculated.
                CalculateBOM();
            }

            // PKDATA SPECIFIC
            if (serParams.StockUnitHashingMethod != ZALDETIA.CommonLibrary.StockUnits.StockUnitHashMethods.HashWithoutSubUnitsAndRecommendationDetails)
            {
                // Write the mulled grouped windows
                writer.WriteStartElement("windowgroupings");
                // A null grouping list still produces an empty windowgroupings element.
                if (mullwindowgroup != null)
                {
                    foreach (AMullWindowGroup MG in mullwindowgroup)
                    {
                        // The true argument makes each top-level grouping write its question
                        // groups. Its children are called with false.
                        GenerateWindowGroupingXML(MG, serParams, true, writer);
                    }
                }
                writer.WriteEndElement();

                writer.WriteStartElement("additionallines");
                foreach (MIREVELCommon oMIREVEL in AdditionalLines)
                {
                    writer.WriteStartElement("additionalline");
                    // In hash-code mode each additionalline element is empty, so only the number
                    // of lines affects the output.
                    if (!bProd) writer.WriteAttributeString("Value", oMIREVEL.ID.ToString());
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }

            // The root windowgroup element is still open here, so anything this call writes
            // becomes part of it.
            LibraryObject.GetWindowGroupPKSerialization(this, writer, false, bProd, serParams);

            // Closes the root element. Flush then pushes buffered output into soOutput, and only
            // after that is the string complete.
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            WindowClassLibTraceHelper.EndDebugTrace(this);
            return soOutput.ToString();
        }

        /// <summary>
        /// Writes one windowgrouping element and then calls itself for every child grouping, nested
        /// inside its Children element, so the XML follows the grouping tree. bProd and bStock are
        /// derived the same way as in GetSerialization.
        /// </summary>
        private void GenerateWindowGroupingXML(AMullWindowGroup mg, PKSerializationParams serParams, bool serializeQuestions, XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("windowgrouping");
            bool bProd = serParams.ForHashCode,
                 bStock = !serParams.ForStockUnitHashing;

            if (!bProd)
            {
                myXmlTextWriter.WriteStartElement("id"); myXmlTextWriter.WriteAttributeString("Value", mg.ID.ToString()); myXmlTextWriter.WriteEndElement();
            }
            // wrapid is written in every mode, unlike id, so the grouping's place in the wrap
            // survives into hash output.
            myXmlTextWriter.WriteStartElement("wrapid");
            myXmlTextWriter.WriteAttributeString("Value", mg.WrapID.ToString());
            myXmlTextWriter.WriteEndElement();
            if (bStock)
            {
                // Each descriptive text is written only when non-null and non-empty, and always as
                // a Value attribute.
                if (!string.IsNullOrEmpty(mg.CommonDLL.GroupName))
                {
                    myXmlTextWriter.WriteStartElement("groupname");
                    myXmlTextWriter.WriteAttributeString("Value", mg.CommonDLL.GroupName);
                    myXmlTextWriter.WriteEndElement();
                }
                if (mg.CommonDLL.ProductCode != null && mg.CommonDLL.ProductCode.Length > 0)
                {
                    myXmlTextWriter.WriteStartElement("productcode");
                    myXmlTextWriter.WriteAttributeString("Value", mg.CommonDLL.ProductCode);
                    myXmlTextWriter.WriteEndElement();
                }
                if (mg.CommonDLL.ShortDescription != null && mg.CommonDLL.ShortDescription.Length > 0)
                {
                    myXmlTextWriter.WriteStartElement("shortdescription");
                    myXmlTextWriter.WriteAttributeString("Value", mg.CommonDLL.ShortDescription);
                    myXmlTextWriter.WriteEndElement();
                }
                if (mg.CommonDLL.LongDescription != null && mg.CommonDLL.LongDescription.Length > 0)
                {
                    myXmlTextWriter.WriteStartElement("longdescription");
                    myXmlTextWriter.WriteAttributeString("Value", mg.CommonDLL.LongDescription);
                    myXmlTextWriter.WriteEndElement();
                }
            }
            if (bStock)
            {
                // These two flags appear only when true, so their Value is always "True".
                if (mg.CommonDLL.CustomProcess)
                {
                    myXmlTextWriter.WriteStartElement("customprocess");
                    myXmlTextWriter.WriteAttributeString("Value", mg.CommonDLL.CustomProcess.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
                if (mg.CommonDLL.UserSelectedCustomProcess)
                {
                    myXmlTextWriter.WriteStartElement("userselectedcustomprocess");
                    myXmlTextWriter.WriteAttributeString("Value", mg.CommonDLL.UserSelectedCustomProcess.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }
            //list of windowsets
            myXmlTextWriter.WriteStartElement("windowsets");
            // The windowsets listed here come from the grouping's wrapping object. Each entry
            // carries its wsid in every mode and its id only outside hash-code mode.
            foreach (AWindowset oWS in mg.WrappingDLL.WindowSets)
            {
                myXmlTextWriter.WriteStartElement("windowset");
                if (!bProd)
                {
                    myXmlTextWriter.WriteStartElement("id"); 
                    myXmlTextWriter.WriteAttributeString("Value", oWS.ID.ToString()); 
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteStartElement("wsid");
                myXmlTextWriter.WriteAttributeString("Value", oWS.WSID.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();

            //list of windows
            myXmlTextWriter.WriteStartElement("windows");
            // Each window entry carries its wid in every mode and its id only outside hash-code
            // mode.
            foreach (AWindow oW in mg.Windows)
            {
                myXmlTextWriter.WriteStartElement("window");
                if (!bProd)
                {
                    myXmlTextWriter.WriteStartElement("id"); 
                    myXmlTextWriter.WriteAttributeString("Value", oW.ID.ToString()); 
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteStartElement("wid");myXmlTextWriter.WriteAttributeString("Value", oW.WID.ToString()); myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();

            //list of mulls

            //TT Change: For Square wrap mark are really structural members, while for TT they are just horizontal or vertical mull posts
            //Input parameter to serializations tells if need to skip serialize mull to avoid adding lower level structural members past the top level
            //3D drawings require these structural members otherwise wrap 1,2,3 will all be considered top level mull posts with the same center X or Y
            if (!serParams.SkipMulls)
            {
                // In hash-code mode each mull element is empty, so only the number of mulls under
                // the grouping is recorded.
                myXmlTextWriter.WriteStartElement("mulls");
                foreach (Mull oMull in mg.Mulls)
                {
                    myXmlTextWriter.WriteStartElement("mull");
                    if (!bProd)
                    {
                        myXmlTextWriter.WriteStartElement("id");
                        myXmlTextWriter.WriteAttributeString("Value", oMull.MullID.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }

            // Question groups are written only for top-level groupings that have them. Children,
            // and groupings with null QuestionGroups, get an empty questiongroups element, so the
            // element is always present.
            if (serializeQuestions && mg.WrappingDLL.QuestionGroups != null)
            {
                UnitConfigSerializationHelper.WriteQuestionGroups(myXmlTextWriter, serParams,
                    mg.WrappingDLL.QuestionGroups, UnitConfigSerializationHelper.QuestionSerializationLevel.Window);
            }
            else
            {
                myXmlTextWriter.WriteStartElement("questiongroups");
                myXmlTextWriter.WriteEndElement();
            }
            // Children are called with serializeQuestions false, so their questions are not
            // repeated at every level. A child still writes its own complete windowgrouping, with
            // its own Children, additional lines and mulls.
            myXmlTextWriter.WriteStartElement("Children");
            foreach (AMullWindowGroup aChild in mg.Children)
            {
                // make sure question only gets serialized once
                GenerateWindowGroupingXML(aChild, serParams, false, myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("additionallines");
            // These additional lines come from the grouping's common object, not from the window
            // group's AdditionalLines written in GetSerialization. They are likewise empty
            // elements in hash-code mode.
            foreach (MIREVELCommon oMIREVEL in mg.CommonDLL.AdditionalLines)
            {
                myXmlTextWriter.WriteStartElement("additionalline");
                if (!bProd) myXmlTextWriter.WriteAttributeString("Value", oMIREVEL.ID.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        ///Gets or sets a value indicating whether [update pk running].
        /// </summary>
        /// <value><c>true</c> if [update pk running]; otherwise, <c>false</c>.</value>
        public sealed override bool UpdatePKRunning
        {
            get => m_bUpdatePKRunning;
            set => m_bUpdatePKRunning = value;
        }
        /// <summary>
        /// load a serialization created by something else...
        /// </summary>
        /// <param name="sXML"></param>
        /// <param name="CheckPKUpdate"></param>
        /// <returns></returns>
        public sealed override string LoadSerialization(string sXML, bool CheckPKUpdate)
        {
            // The defaults are: no new line item IDs, no preferences list, and a messages node
            // written.
            return this.LoadSerialization(sXML, CheckPKUpdate, false, null, true);
        }
        public sealed override string LoadSerialization(string sXML, bool CheckPKUpdate, bool NewLineItemIDs)
        {
            return this.LoadSerialization(sXML, CheckPKUpdate, NewLineItemIDs, null, true);
        }
        public sealed override string LoadSerialization(string sXML, bool CheckPKUpdate, bool NewLineItemIDs, ZALDETIA.CommonLibrary.Preferences.clsPreferencesList oPrefs)
        {
            return this.LoadSerialization(sXML, CheckPKUpdate, NewLineItemIDs, oPrefs, true);
        }
        /// <summary>
        /// All string overloads end here. The XML is parsed into an XmlDocument and handed to the
        /// document-based overload. Malformed or empty text makes LoadXml throw an XmlException
        /// before that overload is reached.
        /// </summary>
        public sealed override string LoadSerialization(string sXML, bool CheckPKUpdate, bool NewLineItemIDs,
            ZALDETIA.CommonLibrary.Preferences.clsPreferencesList oPrefs, bool writeMessagesNode)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            return LoadSerialization(doc, CheckPKUpdate, NewLineItemIDs, oPrefs, writeMessagesNode);
        }
    }
}
