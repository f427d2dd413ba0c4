/*
 * Writes a window unit as XML through an XmlWriter that is already open. GetSerialization opens a
 * "window" element, calls WriteRecordID for the identity and template data, then writes the unit's
 * properties, mulls, question groups, grille data, glasses, dimensions and sub units, and finally
 * lets the library object add its own content before closing the element. Two switches from
 * PKSerializationParams decide what is left out. ForHashCode drops values that differ between
 * otherwise equal units, such as the version, ids, start positions and mull ids.
 * ForStockUnitHashing turns off full serialization, which drops display names, descriptions, sizes
 * and most flags. Sub units are written by calling GetSerialization again with the same arguments,
 * so the output nests.
 */
using System;
using System.Xml;
using System.Collections;

namespace WeltaRia
{	
	public partial class Window : AWindow
	{
        #region serialization
        /// <summary>
        /// Writes sibling elements into whatever element the writer has open. GetSerialization
        /// calls it right after opening "window", so these become that element's first children.
        /// The wid element is always written. The templates element is written only for
        /// template-loaded units, and it records m_OriginalTemplates rather than the current
        /// templates.
        /// </summary>
        public sealed override void WriteRecordID(XmlWriter writer)
        {
            writer.WriteStartElement("wid");
            writer.WriteAttributeString("Value", wid.ToString());
            writer.WriteEndElement();

            // When m_LoadedFromTemplate is true, m_OriginalTemplates must be set, because its
            // members are read here without a null check.
            if(m_LoadedFromTemplate) 
            {
                writer.WriteStartElement("templates");
                // Template values are written as raw integers: each enum is cast to int.
                // Renumbering any of these enums therefore changes the output and how older XML
                // reads back.
                int iVal = m_OriginalTemplates.SeriesID;
                writer.WriteAttributeString("series", iVal.ToString());
                
                iVal = (int) m_OriginalTemplates.ProductType;
                writer.WriteAttributeString("producttype", iVal.ToString());

                iVal = (int) m_OriginalTemplates.BaseProductType;
                writer.WriteAttributeString("baseproducttype", iVal.ToString());

                iVal = (int) m_OriginalTemplates.ProductConfiguration;
                writer.WriteAttributeString("productconfiguration", iVal.ToString());

                iVal = (int) m_OriginalTemplates.Shape;
                writer.WriteAttributeString("shape", iVal.ToString());

                SubUnitTypes iType = m_OriginalTemplates.SubUnitType;
                // The subunittype attribute is left out for NotSpecified, so a reader has to treat
                // a missing attribute as NotSpecified.
                if(iType != SubUnitTypes.NotSpecified) 
                {
                    iVal = (int) iType;
                    writer.WriteAttributeString("subunittype", iVal.ToString());
                }
                // The split list nests inside templates as one subunittype child per entry. A null
                // or empty list writes no splitlist element at all.
                if((m_OriginalTemplates.SplitList != null) &&  (m_OriginalTemplates.SplitList.Length > 0))  
                {
                    writer.WriteStartElement("splitlist");
                    foreach(SubUnitTypes m_iType in m_OriginalTemplates.SplitList) 
                    {
                        writer.WriteStartElement("subunittype");
                        writer.WriteAttributeString("Value", ((int)m_iType).ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                writer.WriteEndElement();
            }
        }

        /// <summary>
        /// bFullSerialization is false only for stock unit hashing, and it is independent of
        /// bForHashCode. So there are four combinations, and each element below states which of the
        /// two flags it needs.
        /// </summary>
        public sealed override void GetSerialization(bool forStandard, PKSerializationParams serParams, XmlWriter myXmlTextWriter)
		{
            // Paired with EndDebugTrace as the last statement of this method.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window GetSerialization");
            bool bForHashCode = serParams.ForHashCode;
            bool bFullSerialization = !(serParams.ForStockUnitHashing);
            myXmlTextWriter.WriteStartElement("window");
            if (!bForHashCode)
                myXmlTextWriter.WriteAttributeString("Version", "7");
            this.WriteRecordID(myXmlTextWriter);
            // Writes the current split list directly under window. It can differ from the original
            // list that WriteRecordID wrote inside templates.
            if ((m_LoadedFromTemplate) && (m_CurrentTemplates.SplitList != null) && (m_CurrentTemplates.SplitList.Length > 0))
            {
                myXmlTextWriter.WriteStartElement("splitlist");
                foreach (SubUnitTypes iSplit in m_CurrentTemplates.SplitList)
                {
                    myXmlTextWriter.WriteStartElement("subunittype");
                    myXmlTextWriter.WriteAttributeString("Value", ((int)iSplit).ToString());
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }
            // Each enum field below is written only when it is not NotSpecified. Its displayname
            // attribute is added only in full mode and only when m_CurrentTemplates exists.
            if (m_iProductType != ProductTypes.NotSpecified)
            {
                myXmlTextWriter.WriteStartElement("producttype");
                myXmlTextWriter.WriteAttributeString("Value", ((int)m_iProductType).ToString());
                if (m_CurrentTemplates != null && bFullSerialization)
                {
                    myXmlTextWriter.WriteAttributeString("displayname", m_CurrentTemplates.ProductTypeDisplayName);
                }
                myXmlTextWriter.WriteEndElement();
            }
            // A series id of 0 counts as unset and is not written.
            if (m_iSeriesID != 0)
            {
                myXmlTextWriter.WriteStartElement("seriesid");
                myXmlTextWriter.WriteAttributeString("Value", m_iSeriesID.ToString());
                if (m_CurrentTemplates != null && bFullSerialization)
                {
                    myXmlTextWriter.WriteAttributeString("displayname", m_CurrentTemplates.SeriesDisplayName);
                }
                myXmlTextWriter.WriteEndElement();
            }
            if (m_iSubUnitType != SubUnitTypes.NotSpecified)
            {
                myXmlTextWriter.WriteStartElement("subunittype");
                myXmlTextWriter.WriteAttributeString("Value", ((int)m_iSubUnitType).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (m_iBaseProductType != ProductTypes.NotSpecified)
            {
                myXmlTextWriter.WriteStartElement("baseproducttype");
                myXmlTextWriter.WriteAttributeString("Value", ((int)m_iBaseProductType).ToString());
                if (m_CurrentTemplates != null && bFullSerialization)
                {
                    myXmlTextWriter.WriteAttributeString("displayname", m_CurrentTemplates.BaseProductTypeDisplayName);
                }
                myXmlTextWriter.WriteEndElement();
            }
            if (m_iProductConfiguration != ProductConfigurations.NotSpecified)
            {
                myXmlTextWriter.WriteStartElement("productconfiguration");
                myXmlTextWriter.WriteAttributeString("Value", ((int)m_iProductConfiguration).ToString());
                if (m_CurrentTemplates != null && bFullSerialization)
                {
                    myXmlTextWriter.WriteAttributeString("displayname", m_CurrentTemplates.ProductConfigurationDisplayName);
                }
                myXmlTextWriter.WriteEndElement();
            }
            // From here on, many elements are written only in full mode. Boolean flags are written
            // only when true, so a reader should treat a missing element as false.
            if ((m_iLocation != StandardWindowLocations.NotSpecified) && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("windowlocation");
                myXmlTextWriter.WriteAttributeString("Value", ((int)m_iLocation).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (m_SubUnitShownSeparate && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("subunitshownseparate");
                myXmlTextWriter.WriteAttributeString("Value", m_SubUnitShownSeparate.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (m_sSubUnitName != null && m_sSubUnitName.Length > 0 && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("subunitname");
                myXmlTextWriter.WriteAttributeString("Value", m_sSubUnitName);
                myXmlTextWriter.WriteEndElement();
            }
            // String.Equals handles nulls, so this element appears whenever the name and the
            // display name differ. A name of "A" with display name "A" is skipped. A null name
            // with display name "B" writes "B". Two nulls write nothing.
            if (bFullSerialization && !System.String.Equals(m_sSubUnitName, this.SubUnitDisplayName))
            {
                myXmlTextWriter.WriteStartElement("subunitdisplayname");
                myXmlTextWriter.WriteAttributeString("Value", this.SubUnitDisplayName);
                myXmlTextWriter.WriteEndElement();
            }
            if (bStickyWidth && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("stickywidth");
                myXmlTextWriter.WriteAttributeString("Value", bStickyWidth.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // The id element is always present. In hash mode it has no Value attribute, so the
            // element structure stays the same while the gID stays out of the hash.
            myXmlTextWriter.WriteStartElement("id");
            if (!bForHashCode)
            {
                myXmlTextWriter.WriteAttributeString("Value", this.gID.ToString());
            }
            myXmlTextWriter.WriteEndElement();

            // The backend id needs both full mode and non-hash mode.
            if (bFullSerialization && !bForHashCode)
            {
                myXmlTextWriter.WriteStartElement("BackendID");
                myXmlTextWriter.WriteAttributeString("Value", this.gBackendID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("width");
                // Floats go through serParams.FloatToString rather than ToString, so the caller's
                // parameters choose the text form of numbers.
                myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(Width));
                myXmlTextWriter.WriteEndElement();
            }

            if (bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("height");
                myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(Height));
                myXmlTextWriter.WriteEndElement();
            }

            if (bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("seqid");
                // Unlike its neighbours, seqid stores its value as element text and not as a Value
                // attribute, so a reader must read the inner text.
                myXmlTextWriter.WriteString(this.SeqID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (bFullSerialization)
            {
                if (sLongDescription != null && sLongDescription.Length > 0)
                {
                    myXmlTextWriter.WriteStartElement("longdescription");
                    myXmlTextWriter.WriteAttributeString("Value", sLongDescription);
                    myXmlTextWriter.WriteEndElement();
                }
                if (sShortDescription != null && sShortDescription.Length > 0)
                {
                    myXmlTextWriter.WriteStartElement("shortdescription");
                    myXmlTextWriter.WriteAttributeString("Value", sShortDescription);
                    myXmlTextWriter.WriteEndElement();
                }
            }

            if (bWrapUnitSeparately && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("wrapunitseparately");
                myXmlTextWriter.WriteAttributeString("Value", bWrapUnitSeparately.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            //Unit level Grille App Answered for
            if (GrilleAppAnsweredBy != AnsweredBy.Code)
            {
                // Written in every mode, including both hashing modes, whenever the answer source
                // is not AnsweredBy.Code. A changed answer source therefore changes hashes too.
                myXmlTextWriter.WriteStartElement("grilleappansweredby");
                myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int) this.GrilleAppAnsweredBy));
                myXmlTextWriter.WriteEndElement();
            }

            //Unit level Grille pattern answered for
            if (GrillePatternAnsweredBy != AnsweredBy.Code)
            {
                myXmlTextWriter.WriteStartElement("grillepatternansweredby");
                myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int) this.GrillePatternAnsweredBy));
                myXmlTextWriter.WriteEndElement();
            }

            if (Custom && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("custom");
                myXmlTextWriter.WriteAttributeString("Value", Custom.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // Positions are skipped in hash mode. startx and starty are written only when
            // non-zero, so a missing element means 0.
            if (!bForHashCode)
            {
                if (this.fStartX != 0)
                {
                    myXmlTextWriter.WriteStartElement("startx");
                    myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(fStartX));
                    myXmlTextWriter.WriteEndElement();
                }

                // Unlike startx and starty, this flag also needs full mode.
                if (bShowStartXInDec && bFullSerialization)
                {
                    myXmlTextWriter.WriteStartElement("showstartxindec");
                    myXmlTextWriter.WriteAttributeString("Value", bShowStartXInDec.ToString());
                    myXmlTextWriter.WriteEndElement();
                }

                if (this.fStartY != 0)
                {
                    myXmlTextWriter.WriteStartElement("starty");
                    myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(fStartY));
                    myXmlTextWriter.WriteEndElement();
                }
            }

            if (bFullSerialization && !String.IsNullOrEmpty(VisualIndicator))
            {
                myXmlTextWriter.WriteStartElement("visualindicator");
                myXmlTextWriter.WriteAttributeString("Value", this.VisualIndicator);
                myXmlTextWriter.WriteEndElement();
            }

            // The shape is always written, under the element name windowtype. Only its displayname
            // attribute depends on the mode.
            myXmlTextWriter.WriteStartElement("windowtype");
            myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)m_iShape));
            if (m_CurrentTemplates != null && bFullSerialization)
            {
                myXmlTextWriter.WriteAttributeString("displayname", m_CurrentTemplates.ShapeDisplayName);
            }
            myXmlTextWriter.WriteEndElement();

            // Facing is left out only when stock unit hashing is on and the app config exists with
            // ResolveADPStockUnitMatching true. For example, stock hashing with a null config
            // still writes facing. The same happens with a config whose flag is false. The cast
            // expects the config to be a ParadigmPlusAppConfig.
            if(!serParams.ForStockUnitHashing || (this.libraryobject.ParadigmPlusAppConfig == null || !((ParadigmPlusAppConfig)this.libraryobject.ParadigmPlusAppConfig).ResolveADPStockUnitMatching))
            {
                myXmlTextWriter.WriteStartElement("facing");
                myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)this.facing));
                myXmlTextWriter.WriteEndElement();
            }

            if (bShowFacing && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("showfacing");
                myXmlTextWriter.WriteAttributeString("Value", bShowFacing.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (IsStandard && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("isstandard");
                myXmlTextWriter.WriteAttributeString("Value", IsStandard.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if(bFullSerialization)
            {
                // A standard id equal to Guid.Empty counts as having none and writes no element.
                Guid standardId = this.GetStandardID();                
                if (standardId != Guid.Empty)
                {
                    myXmlTextWriter.WriteStartElement("standardid");
                    myXmlTextWriter.WriteAttributeString("Value", standardId.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }

            if (bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("numberofunits");
                myXmlTextWriter.WriteAttributeString("Value", this.NumberOfUnits.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (CustomMulling && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("custommulling");
                myXmlTextWriter.WriteAttributeString("Value", CustomMulling.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(this.CustomUnitType) && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("customunittype");
                myXmlTextWriter.WriteAttributeString("Value", this.CustomUnitType);
                myXmlTextWriter.WriteEndElement();
            }

            if (sProductLine != null && sProductLine.Length > 0 && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("productline");
                myXmlTextWriter.WriteAttributeString("Value", sProductLine);
                myXmlTextWriter.WriteEndElement();
            }

            if (bAllwaysMirror && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("allwaysmirror");
                myXmlTextWriter.WriteAttributeString("Value", bAllwaysMirror.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (assemblyType != AssemblyTypes.None && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("assemblytype");
                // Convert.ToInt32 on the enum gives its underlying number, the same form as the
                // explicit casts above.
                myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(assemblyType).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.ApplyImageQuestionVisible && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("ApplyImageQuestionVisible");
                myXmlTextWriter.WriteAttributeString("Value", ApplyImageQuestionVisible.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // Written in every mode whenever an image is present and GetAppliedImageSerialization
            // returns true, filling sAppliedImage through the ref argument. CDATA keeps the string
            // unescaped.
            if(this.AppliedImage!=null)
            {
                string sAppliedImage = null;
                bool bAppliedImage = this.GetAppliedImageSerialization(ref sAppliedImage);
                if (bAppliedImage)
                {
                    myXmlTextWriter.WriteStartElement("AppliedImage");
                    myXmlTextWriter.WriteCData(sAppliedImage);
                    myXmlTextWriter.WriteEndElement();
                }
            }

            // The path is compared with string.Empty by value. The element also needs full mode
            // and non-hash mode.
            if ((this.AppliedImagePath != string.Empty) && bFullSerialization && !bForHashCode)
            {
                myXmlTextWriter.WriteStartElement("AppliedImagePath");
                myXmlTextWriter.WriteAttributeString("Value", this.AppliedImagePath);
                myXmlTextWriter.WriteEndElement();
            }

            // The four sides are always written in the order left, right, top, bottom, and each
            // container appears even when it is empty. In hash mode every mull still writes an
            // element, just without its id. For example, two left mulls write two empty leftmull
            // elements, so the mull count per side still affects the hash.
            if (!serParams.SkipMulls)
            {
                myXmlTextWriter.WriteStartElement("leftmulls");
				foreach(Mull aMull in leftmulls)
				{
					myXmlTextWriter.WriteStartElement("leftmull");
                    if (!bForHashCode)
                    {
                        myXmlTextWriter.WriteAttributeString("Value", aMull.MullID.ToString());
                    }
					myXmlTextWriter.WriteEndElement();
				}
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("rightmulls");
				foreach(Mull aMull in rightmulls)
				{
					myXmlTextWriter.WriteStartElement("rightmull");
                    if (!bForHashCode)
                    {
                        myXmlTextWriter.WriteAttributeString("Value", aMull.MullID.ToString());
                    }
					myXmlTextWriter.WriteEndElement();
				}
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("topmulls");
				foreach(Mull aMull in topmulls)
				{
					myXmlTextWriter.WriteStartElement("topmull");
                    if (!bForHashCode)
                    {
                        myXmlTextWriter.WriteAttributeString("Value", aMull.MullID.ToString());
                    }
					myXmlTextWriter.WriteEndElement();
				}
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("bottommulls");
				foreach(Mull aMull in bottommulls)
				{
					myXmlTextWriter.WriteStartElement("bottommull");
                    if (!bForHashCode)
                    {
                        myXmlTextWriter.WriteAttributeString("Value", aMull.MullID.ToString());
                    }
					myXmlTextWriter.WriteEndElement();
				}
				myXmlTextWriter.WriteEndElement();
			}

            // Window-level question groups are written in every mode. The helper receives
            // serParams to decide what each question contributes.
            UnitConfigSerializationHelper.WriteQuestionGroups(myXmlTextWriter, serParams, questionGroups,
                UnitConfigSerializationHelper.QuestionSerializationLevel.Window);

            // WriteRaw inserts the stained glass string without escaping, so it has to be
            // well-formed XML on its own.
            if (oStainedGlass != null && bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("stainedglass");
                myXmlTextWriter.WriteRaw(oStainedGlass.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }

            // CreateGrilleData runs on every glass as part of serializing, before
            // HaveGlassGrilleData is checked and before the glasses are written below. Keep this
            // call ahead of both.
            if(glass!=null)
            {
                foreach (Glass g in glass)
                    g.CreateGrilleData();
            }

            // In stock-unit mode, the element appears only when the group is missing or hidden,
            // and it carries just Visible, which is "False" in both cases. In full mode, it
            // appears whenever the group exists, with its names.
            if (!bFullSerialization)
            {
                if (GrilleQuestionGroup == null || !GrilleQuestionGroup.Visible)
                {
                    myXmlTextWriter.WriteStartElement("GrilleQuestionGroup");
                    myXmlTextWriter.WriteAttributeString("Visible", (GrilleQuestionGroup != null && GrilleQuestionGroup.Visible).ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }
            else
            {
                if (GrilleQuestionGroup != null)
                {
                    myXmlTextWriter.WriteStartElement("GrilleQuestionGroup");
                    myXmlTextWriter.WriteAttributeString("Visible", GrilleQuestionGroup.Visible.ToString());
                    myXmlTextWriter.WriteAttributeString("DisplayName", GrilleQuestionGroup.Name);
                    myXmlTextWriter.WriteAttributeString("BackendName", GrilleQuestionGroup.BackendName);
                    myXmlTextWriter.WriteEndElement();
                }
            }

            // The displayname element is always written. Its Value is written only in full mode,
            // and the visible element only when the app is hidden.
            if (grilleapp != null)
            {
                myXmlTextWriter.WriteStartElement("grilleapp");
                myXmlTextWriter.WriteStartElement("gai");
                myXmlTextWriter.WriteAttributeString("Value", grilleapp.GAI.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("displayname");
                if(bFullSerialization)
                {
                    myXmlTextWriter.WriteAttributeString("Value", grilleapp.DisplayName);
                }
                myXmlTextWriter.WriteEndElement();
                if (!grilleapp.Visible)
                {
                    myXmlTextWriter.WriteStartElement("visible");
                    myXmlTextWriter.WriteAttributeString("Value", grilleapp.Visible.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
                // The question display name is written in both modes. The backend name below needs
                // full mode.
                if ((this.GrilleQuestionGroup != null && this.GrilleQuestionGroup.GrilleTypeQuestion != null))
                {
                    myXmlTextWriter.WriteStartElement("questiondisplayname");
                    myXmlTextWriter.WriteAttributeString("Value", this.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName);
                    myXmlTextWriter.WriteEndElement();
                }
                if (this.GrilleQuestionGroup != null && this.GrilleQuestionGroup.GrilleTypeQuestion != null && bFullSerialization)
                {
                    myXmlTextWriter.WriteStartElement("questionbackendname");
                    myXmlTextWriter.WriteAttributeString("Value", this.GrilleQuestionGroup.GrilleTypeQuestion.BackendName);
                    myXmlTextWriter.WriteEndElement();
                }
                UnitConfigSerializationHelper.WriteQuestions(myXmlTextWriter, serParams, grilleapp.Questions, UnitConfigSerializationHelper.QuestionSerializationLevel.GrilleApp);
                myXmlTextWriter.WriteEndElement();
            }

            if (grillepattern != null)
            {
                myXmlTextWriter.WriteStartElement("grillepattern");
                myXmlTextWriter.WriteStartElement("gpi");
                myXmlTextWriter.WriteAttributeString("Value", grillepattern.GPI.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("displayname");
                if(bFullSerialization)
                {
                    myXmlTextWriter.WriteAttributeString("Value", grillepattern.DisplayName);
                }
                myXmlTextWriter.WriteEndElement();
                if (!grillepattern.Visible)
                {
                    myXmlTextWriter.WriteStartElement("visible");
                    myXmlTextWriter.WriteAttributeString("Value", grillepattern.Visible.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
                if (this.GrilleQuestionGroup != null && this.GrilleQuestionGroup.GrillePatternQuestion != null)
                {
                    myXmlTextWriter.WriteStartElement("questiondisplayname");
                    myXmlTextWriter.WriteAttributeString("Value", this.GrilleQuestionGroup.GrillePatternQuestion.DisplayName);
                    myXmlTextWriter.WriteEndElement();
                }
                if (this.GrilleQuestionGroup != null && this.GrilleQuestionGroup.GrillePatternQuestion != null && bFullSerialization)
                {
                    myXmlTextWriter.WriteStartElement("questionbackendname");
                    myXmlTextWriter.WriteAttributeString("Value", this.GrilleQuestionGroup.GrillePatternQuestion.BackendName);
                    myXmlTextWriter.WriteEndElement();
                }
                // Pattern questions are written only when HaveGlassGrilleData returns false.
                if (!HaveGlassGrilleData()) UnitConfigSerializationHelper.WriteQuestions(myXmlTextWriter, serParams, grillepattern.Questions, UnitConfigSerializationHelper.QuestionSerializationLevel.GrillePattern);
                if(bFullSerialization)
                {
                    myXmlTextWriter.WriteStartElement("grillebars");
                    // Current bars and original bars are written as two separate lists. Each bar
                    // serializes itself, given the hash flag.
                    foreach (GrilleBar gb in grillepattern.GrilleBars)
                        gb.GetSerialization(bForHashCode, myXmlTextWriter);
                    myXmlTextWriter.WriteEndElement();
                }
                if(bFullSerialization)
                {
                    myXmlTextWriter.WriteStartElement("grillebarsoriginal");
                    foreach (GrilleBar gb in grillepattern.GrilleBarsOriginal) 
                        gb.GetSerialization(bForHashCode, myXmlTextWriter);
                    myXmlTextWriter.WriteEndElement();
                }
                if(bFullSerialization)
                {
                    myXmlTextWriter.WriteStartElement("truncationhistory");
                    // Each history entry is an ArrayList whose items the foreach unboxes to int.
                    // One barhistory element is written per entry.
                    foreach(ArrayList barHistory in grillepattern.TruncationHistory)
                    {
                        myXmlTextWriter.WriteStartElement("barhistory");
                        foreach(int deletedChildIndex in barHistory)
                        {
                            myXmlTextWriter.WriteStartElement("deletedchildindex");
                            myXmlTextWriter.WriteAttributeString("Value",deletedChildIndex.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }
                        myXmlTextWriter.WriteEndElement();
                    }
                    myXmlTextWriter.WriteEndElement();
                }
                // Connection points are written raw in every mode, inside grillepattern and just
                // before it closes.
                myXmlTextWriter.WriteRaw(grillepattern.SelectedConnectionPoints.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }

            // The glasses container is always written. It stays empty when glass is null.
            myXmlTextWriter.WriteStartElement("glasses");
            if(glass!=null)
            {
                foreach (Glass g in glass)
                g.GetSerialization(serParams, myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();

            // Dimensions are written at Window level. The helper receives libraryobject along with
            // serParams.
            UnitConfigSerializationHelper.WriteDimensions(myXmlTextWriter, serParams, dimensions, UnitConfigSerializationHelper.DimensionSerializationLevel.Window, libraryobject);

            if (bFullSerialization)
            {
                myXmlTextWriter.WriteStartElement("gridpositions");
                // Each position becomes a gridposition element holding a col child and a row
                // child, in that order.
                foreach (GridPosition gp in gridpositions)
                {
                    myXmlTextWriter.WriteStartElement("gridposition");
                    myXmlTextWriter.WriteStartElement("col");
                    myXmlTextWriter.WriteAttributeString("Value", gp.Column.ToString());
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("row");
                    myXmlTextWriter.WriteAttributeString("Value", gp.Row.ToString());
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }

            // Wrapping questions are written only for a standard and only from the top-level
            // window (ParentWindow null), so nested sub units do not repeat them. ParentWrapping
            // must be set in that case.
            if ((forStandard) && (ParentWindow == null))
            {
                myXmlTextWriter.WriteStartElement("wrapping");
                UnitConfigSerializationHelper.WriteQuestionGroups(myXmlTextWriter, serParams, ParentWrapping.QuestionGroups,
                    UnitConfigSerializationHelper.QuestionSerializationLevel.Wrapping);
                myXmlTextWriter.WriteEndElement();
            }

            // Each sub unit is serialized through its own GetSerialization with the same
            // forStandard and serParams. For a Window sub unit, this produces a nested window
            // element inside subunits.
            if ((m_SubUnits != null) && (m_SubUnits.Count > 0))
            {
                myXmlTextWriter.WriteStartElement("subunits");
                foreach (AWindow aWindow in m_SubUnits)
                {
                    aWindow.GetSerialization(forStandard, serParams, myXmlTextWriter);
                }
                myXmlTextWriter.WriteEndElement();
            }

            // The library object writes its extra content while the window element is still open,
            // so that content ends up as the element's last children.
            this.LibraryObject.GetWindowPKSerialization(this, myXmlTextWriter, forStandard, bForHashCode, serParams);

            // Closes window. Every WriteStartElement above must stay matched by a WriteEndElement,
            // or this call will close the wrong element.
            myXmlTextWriter.WriteEndElement();
			
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}
		#endregion
	}
}
