/*
 * Implements vertical mull and facing behaviour for a Windowset. Four SetVerticalMull overloads
 * find the mull in vmulls whose ID matches and change its width value, its answer or its type.
 * Each can repeat the change on the mull that GetMirroredMull returns. Each change is reported to
 * libraryobject as a pair of before and after states, after which the windows are refilled and the
 * parent group recalculates its mull groupings. The Facing setter passes a new facing to every
 * grid window and may swap the outermost windows and relink them to the end mulls. The
 * serialization methods write windows, grid positions, standard IDs and optionally mulls as XML
 * strings.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.CommonLibrary;
using System.Linq;

namespace WeltaRia
{
	public partial class Windowset : AWindowset
	{
        /// <summary>
        /// Writes Value into both Value and Width of the mull matching MullID, and drops any answer
        /// so the number stands on its own. With Mirror set, the mirrored mull receives the type
        /// the source mull already had, not the MullType argument. If no mull matches,
        /// originalVerticalType stays MedianMull.
        /// </summary>
        public override void SetVerticalMull(Guid MullID, float Value, MullTypes MullType, bool Mirror)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset SetVerticalMull");
            int iMullCount = 0;
            Mull foundMull;
            MullTypes originalVerticalType = MullTypes.MedianMull;

            foreach (Mull oMull in this.vmulls)
            {
                if (oMull.MullID == MullID)
                {
                    // The clone is taken before any field is touched, so BeforeChangeMullWidth
                    // receives the state before the edit alongside the edited mull.
                    Mull oBeforeMull = (Mull)oMull.Clone();
                    oMull.Value = Value;
                    oMull.Width = Value;
                    // CurrentAnswer and both answered-by fields are reset, so the mull no longer
                    // carries its previous answer or the record of who set it.
                    oMull.CurrentAnswer = null;
                    oMull.MullValueAnsweredBy = AnsweredBy.None;
                    oMull.AnsweredBy = AnsweredBy.None;

                    if (libraryobject != null)
                    {
                        libraryobject.BeforeChangeMullWidth(oBeforeMull, oMull, oParentWindowGroup, this);
                    }
                    originalVerticalType = oMull.MullType;
                    // Only the first mull with a matching ID is changed. The loop stops here,
                    // which also fixes originalVerticalType to that mull's type.
                    break;
                }
                iMullCount++;
            }

            if (Mirror)
            {
                // The mirror is looked up by the source mull's ID. A null result skips the whole
                // mirror step, leaving only the source mull changed.
                foundMull = GetMirroredMull(MullID);
                if (foundMull != null)
                {
                    Mull oBeforeMull = (Mull)foundMull.Clone();
                    // The type is set first and reported through BeforeChangeMullType only when it
                    // really differs.
                    foundMull.MullType = originalVerticalType;
                    if (oBeforeMull.MullType != foundMull.MullType)
                    {
                        if (libraryobject != null)
                        {
                            libraryobject.BeforeChangeMullType(oBeforeMull, foundMull, oParentWindowGroup, this);
                            // The snapshot is retaken after the type notification, so the
                            // following width notification compares against the state after the
                            // type change rather than the original one.
                            oBeforeMull = (Mull)foundMull.Clone();
                        }
                    }

                    foundMull.Value = Value;
                    foundMull.Width = Value;
                    foundMull.CurrentAnswer = null;
                    foundMull.AnsweredBy = AnsweredBy.None;
                    foundMull.MullValueAnsweredBy = AnsweredBy.None;
                    // Unlike the source mull, the mirror also has MullMirrorAnsweredBy cleared.
                    foundMull.MullMirrorAnsweredBy = AnsweredBy.None;

                    if (libraryobject != null)
                    {
                        libraryobject.BeforeChangeMullWidth(oBeforeMull, foundMull, oParentWindowGroup, this);
                    }
                }
            }

            // While the windowset is loading, the values are stored but the window refill and the
            // group recalculation are skipped.
            if (this.bLoadingWindowset == false)
            {
                this.FillWindowsWrap();
                if (this.oParentWindowGroup != null)
                {
                    // The parent group recalculation runs after this set's windows have been
                    // refilled.
                    oParentWindowGroup.CalcMullWindowGroups(true);
                }
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Follows the same flow as the value overload but stores answer as CurrentAnswer in place
        /// of writing Value and Width. Here the mirrored mull receives the MullType argument, not
        /// the source mull's type.
        /// </summary>
        public override void SetVerticalMull(Guid MullID, Answer answer, MullTypes MullType, bool Mirror)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset SetVerticalMull");
            int iMullCount = 0;
            Mull foundMull;

            foreach (Mull oMull in this.vmulls)
            {
                if (oMull.MullID == MullID)
                {
                    Mull oBeforeMull = (Mull)oMull.Clone();
                    // Value and Width are left as they were; only the answer and the answered-by
                    // fields change.
                    oMull.CurrentAnswer = answer;
                    oMull.MullValueAnsweredBy = AnsweredBy.None;
                    oMull.AnsweredBy = AnsweredBy.None;
                    if (libraryobject != null)
                    {
                        libraryobject.BeforeChangeMullWidth(oBeforeMull, oMull, oParentWindowGroup, this);
                    }
                        
                    break;
                }
                iMullCount++;
            }

            if (Mirror)
            {
                foundMull = GetMirroredMull(MullID);
                if (foundMull != null)
                {
                    Mull oBeforeMull = (Mull)foundMull.Clone();
                    foundMull.MullType = MullType;
                    if (oBeforeMull.MullType != foundMull.MullType)
                    {
                        if (libraryobject != null)
                        {
                            libraryobject.BeforeChangeMullType(oBeforeMull, foundMull, oParentWindowGroup, this);
                            oBeforeMull = (Mull)foundMull.Clone();
                        }
                    }

                    foundMull.CurrentAnswer = answer;
                    foundMull.MullValueAnsweredBy = AnsweredBy.None;
                    foundMull.AnsweredBy = AnsweredBy.None;
                    foundMull.MullMirrorAnsweredBy = AnsweredBy.None;

                    if (libraryobject != null)
                    {
                        libraryobject.BeforeChangeMullWidth(oBeforeMull, foundMull, oParentWindowGroup, this);
                    }
                }
            }

            if (this.bLoadingWindowset == false)
            {
                this.FillWindowsWrap();
                if (this.oParentWindowGroup != null)
                {
                    oParentWindowGroup.CalcMullWindowGroups(true);
                }
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        [Obsolete("SetVerticalMull(MullID,MullType) has been replaced with SetVerticalMull(MullID,MullType,Mirror)")]
        public override void SetVerticalMull(Guid MullID, MullTypes MullType)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset SetVerticalMull");
            foreach (Mull oMull in this.vmulls)
            {
                if (oMull.MullID == MullID)
                {
                    Mull oBeforeMull = (Mull)oMull.Clone();
                    oMull.MullType = MullType;

                    oMull.AnsweredBy = AnsweredBy.None;
                    oMull.MullValueAnsweredBy = AnsweredBy.None;

                    // 3017
                    // check to see we need to run the sanity stuff
                    MullTypes maketype = oMull.MullType;
                    // Only the median, post and pre types get the repair below; every other type
                    // passes through unchanged.
                    switch (maketype)
                    {
                        case (MullTypes.MedianMull):
                        case (MullTypes.PostMull):
                        case (MullTypes.PreMull):
                            {
                                // For a multi-choice mull, the current answer stays if a visible
                                // answer has a FloatValue exactly equal to Value and a type equal
                                // to the new type; otherwise Answers[0] becomes current. For
                                // example, Value 20 with visible answers of the new type at 15 and
                                // 20 keeps the answer; with only 15 and 25, Answers[0] is chosen.
                                // Other question types are clamped instead, so with a range of 10
                                // to 50, a Value of 60 becomes 10.
                                if (oMull.QuestionType == MullQuestionTypes.MultiChoiceNumeric)
                                {
                                    // question list type, verify we can change the type
                                    bool bFoundAnswer = false;
                                    foreach (MullAnswer oAnswer in oMull.Answers)
                                    {
                                        if ((oMull.Value == oAnswer.FloatValue) &&
                                            (oAnswer.mullType == oMull.MullType) &&
                                            // 2859, visible
                                            (oAnswer.Visible == true))
                                        {
                                            bFoundAnswer = true;
                                            break;
                                        }
                                    }

                                    // With an empty Answers list, nothing is chosen and
                                    // CurrentAnswer stays as it was.
                                    if ((bFoundAnswer == false) && (oMull.Answers.Count > 0))
                                    {
                                        oMull.CurrentAnswer = oMull.Answers[0];
                                    }
                                }
                                else
                                {
                                    // not list type, check range
                                    if ((oMull.Value > oMull.MaxValue) || (oMull.Value < oMull.MinValue))
                                    {
                                        // out of range for type, set value to the minimum 
                                        oMull.Value = oMull.MinValue;
                                    }
                                }
                                break;
                            }
                        default:
                            {
                                break;
                            }
                    }
                    // EOF 3017

                    if (libraryobject != null)
                    {
                        // The type notification follows the repair, so libraryobject sees the
                        // repaired mull against the clone taken before the change.
                        libraryobject.BeforeChangeMullType(oBeforeMull, oMull, oParentWindowGroup, this);
                    }

                    break;
                }
            }

            // This overload refills the windows and regroups even while bLoadingWindowset is true.
            FillWindowsWrap();
            if (this.oParentWindowGroup != null)
            {
                oParentWindowGroup.CalcMullWindowGroups(true);
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Sets the matching mull's type and repairs its answer or value for that type. With Mirror
        /// set, it carries the outcome, meaning either the chosen answer or the value plus the
        /// custom flag, onto the mirrored mull. Like the obsolete overload, it refills and regroups
        /// regardless of bLoadingWindowset.
        /// </summary>
        public override void SetVerticalMull(Guid MullID, MullTypes MullType, bool Mirror)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset SetVerticalMull");
            // 3017
            int iMullCount = 0;
            Mull foundMull = null;
            // Holds the answer chosen for the source mull; it is passed to the mirror only when
            // bHasAnswer is true.
            Answer foundAnswer = null;
            // These values carry the source joint's outcome over to the mirrored joint. The value
            // -1 stays only when no joint matches MullID.
            float foundAnswerValue = -1;
            // bHasAnswer decides what the mirror receives: true passes foundAnswer, false passes
            // foundAnswerValue as both Value and Width.
            bool bHasAnswer = false;
            bool bCustom = false;

            foreach (Mull oMull in this.vmulls)
            {
                if (oMull.MullID == MullID)
                {
                    Mull oBeforeMull = (Mull)oMull.Clone();

                    oMull.MullType = MullType;
                    oMull.AnsweredBy = AnsweredBy.None;
                    oMull.MullValueAnsweredBy = AnsweredBy.None;

                    // check to see we need to run the sanity stuff

                    MullTypes maketype = oMull.MullType;
                    switch (maketype)
                    {
                        // A Custom type marks the mull custom, makes its width follow its current
                        // Value and drops any answer, so the mirror later receives a value and not
                        // an answer.
                        case (MullTypes.Custom):
                            {
                                oMull.IsCustom = true;
                                oMull.Width = oMull.Value;
                                oMull.CurrentAnswer = null;    // 6277
                                bHasAnswer = false;
                                foundAnswerValue = oMull.Value;
                                foundAnswer = null;
                                break;
                            }
                        case (MullTypes.MedianMull):
                        case (MullTypes.PostMull):
                        case (MullTypes.PreMull):
                            {
                                if (oMull.QuestionType == MullQuestionTypes.MultiChoiceNumeric)
                                {
                                    // question list type, verify we can change the type
                                    bool bFoundAnswer = false;
                                    // An answer qualifies only if it is visible, has the new type
                                    // and its ID is listed in SelectedMullOption.MullValueIDs.
                                    // When SelectedMullOption is null, no answer qualifies and the
                                    // fallback below applies.
                                    foreach (MullAnswer oAnswer in oMull.Answers)
                                    {
                                        // 4256
                                        if ((oAnswer.Visible == true) &&
                                            (oAnswer.mullType == oMull.MullType) &&
                                            (oMull.SelectedMullOption != null) &&
                                            (oMull.SelectedMullOption.MullValueIDs.Contains(oAnswer.ID) == true))
                                            // EOF 4256
                                        {
                                            bFoundAnswer = true;
                                            foundAnswer = oAnswer;
                                            bHasAnswer = true;
                                            oMull.CurrentAnswer = foundAnswer;
                                            break;
                                        }
                                    }

                                    // The first answer is used when none qualifies. If Answers is
                                    // empty, bHasAnswer stays false and the mirror receives the
                                    // unchanged Value.
                                    if ((bFoundAnswer == false) && (oMull.Answers.Count > 0))
                                    {
                                        oMull.CurrentAnswer = oMull.Answers[0];
                                        foundAnswer = oMull.Answers[0];
                                        bHasAnswer = true;
                                    }
                                }
                                else
                                {
                                    // not list type, check range
                                    if ((oMull.Value > oMull.MaxValue) || (oMull.Value < oMull.MinValue))
                                    {
                                        // out of range for type, set value to the minimum 

                                        oMull.Value = oMull.MinValue;
                                        // The clamped value, for example 10 when the range is 10
                                        // to 50 and Value was 60, is what the mirror will receive.
                                        bHasAnswer = false;
                                        foundAnswerValue = oMull.Value;
                                    }
                                }
                                break;
                            }
                        default:
                            {
                                // Other types keep their value and answer, and bHasAnswer stays
                                // false, so the mirror later receives the current Value.
                                break;
                            }
                    }
                    // The custom flag is read after the switch, so a Custom joint passes on
                    // IsCustom = true. A joint left without an answer passes on its value.
                    bCustom = oMull.IsCustom;
                    // This also covers a multi-choice mull in range that needed no clamp; its
                    // unchanged Value is what passes on.
                    if (!bHasAnswer)
                        foundAnswerValue = oMull.Value;
                    // EOF 3017

                    if (libraryobject != null)
                    {
                        // As in the obsolete overload, notification comes after the repair and
                        // compares against the clone taken before the type was set.
                        libraryobject.BeforeChangeMullType(oBeforeMull, oMull, oParentWindowGroup, this);
                    }

                    break;
                }
                iMullCount++;
            }

            // 3017 handle mirroring
            if (Mirror)
            {
                // The mirror always receives the MullType argument; the notification and the
                // retaken snapshot work the same way as in the value overload.
                foundMull = GetMirroredMull(MullID);
                if (foundMull != null)
                {
                    Mull oBeforeMull = (Mull)foundMull.Clone();
                    foundMull.MullType = MullType;
                    if (oBeforeMull.MullType != foundMull.MullType)
                    {
                        if (libraryobject != null)
                        {
                            libraryobject.BeforeChangeMullType(oBeforeMull, foundMull, oParentWindowGroup, this);
                            oBeforeMull = (Mull)foundMull.Clone();
                        }
                    }


                    // Without an answer, the mirrored joint takes the source's value as its width
                    // too.
                    if (bHasAnswer == false)
                    {
                        foundMull.CurrentAnswer = null;
                        foundMull.Value = foundAnswerValue;
                        foundMull.Width = foundAnswerValue;
                    }
                    else
                    {
                        // With an answer, only CurrentAnswer is copied; the mirror's Value and
                        // Width stay as they were.
                        foundMull.CurrentAnswer = foundAnswer;
                    }
                    // The custom flag is copied in both cases, so the mirror matches the source
                    // mull's IsCustom after the switch.
                    foundMull.IsCustom = bCustom;
                    foundMull.MullValueAnsweredBy = AnsweredBy.None;
                    foundMull.MullMirrorAnsweredBy = AnsweredBy.None;
                    foundMull.AnsweredBy = AnsweredBy.None;

                    if (libraryobject != null)
                    {
                        libraryobject.BeforeChangeMullWidth(oBeforeMull, foundMull, oParentWindowGroup, this);
                    }
                }
            }

            // EOF 3017

            FillWindowsWrap();
            // The parent group recalculates after the windows are refilled, once for the source
            // change and the mirror change together.
            if (this.oParentWindowGroup != null)
            {
                oParentWindowGroup.CalcMullWindowGroups(true);
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

		/// <summary>
		/// The stacking and display properties below only store and return backing fields; setting
		/// them triggers no validation or layout update.
		/// </summary>
		public override bool AllowCenterStack		// 1317  Flags tp allow stacking of windows 
		{
			get{return bAllowCenterStack;}
			set{bAllowCenterStack = value;}
		}
		public override bool CenterStacked
		{
			get{return bCenterStacked;}
			set{bCenterStacked = value;}
		}
		public override Range StackRange // 1322  Added type and range information for center stacking
		{
			get{return stackrange;}
			set{stackrange = value;}
		}

        public sealed override bool ShowStartXInDec
        {
            get { return this.bShowStartXInDec; }
            set { this.bShowStartXInDec = value; }

        }

        public sealed override bool ShowStartYInDec
        {
            get { return this.bShowStartYInDec; }
            set { this.bShowStartYInDec = value; }

        }

		public override StackingTypes StackingType
		{
			get {return stacktype;}
			set	{stacktype = value;}
		}

		/// <summary>
		/// Returns true and records answeredBy only when the facing actually changes. Passing the
		/// current facing returns false and leaves FacingAnsweredBy untouched. The assignment goes
		/// through the Facing setter, so windows are updated and may be reordered.
		/// </summary>
		public override bool SetFacingAndFacingAnsweredBy(FacingTypes facingType, AnsweredBy answeredBy)
        {
			if (this.Facing != facingType)
			{
				this.Facing  = facingType;
				this.FacingAnsweredBy = answeredBy;
				return true; 
			}
			return false;
        }
        /// <summary>
        /// An auto-property that the Facing setter never touches; only SetFacingAndFacingAnsweredBy
        /// or a direct set changes it.
        /// </summary>
        public override AnsweredBy FacingAnsweredBy
        {
            get;
            set;
        }
        public override FacingTypes Facing
        {
            get { return this.facing; }

			set 
			{
				WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset Facing Set");
                // Assigning the facing the set already has does nothing beyond the trace calls.
                if (value != this.facing)
                {
					// sanity, move first window to other end if grid each just 
					// assume here that the list of windows is correct
					this.facing = value;	
					// Every grid window receives the new facing, even when the reordering below is
					// skipped.
					foreach(AWindow dummy in grid.Windows)
					{
						dummy.Facing = value;
					}

                    // Reordering is on by default when there is no app config, and the config flag
                    // can turn it off. The shelf-position start-Y mode turns it off in all cases.
                    // That mode is read from the parent group when one exists, so the config's own
                    // start-Y mode is consulted only when there is no parent group.
                    bool reorderpositions = true;
                    if (m_oParadigmPlusAppConfig != null)
                    {
                        reorderpositions = m_oParadigmPlusAppConfig.SwapFlankersOnFacingChange;
                    }


                    // 6099
                    if (this.oParentWindowGroup != null)
                    {
                        if (this.oParentWindowGroup.CalculateStartYsVersion == CalculateStartYsVersions.ShelfPosition)
                        {
                            reorderpositions = false;
                        }
                    }
                    else
                    {
                        if ((this.m_oParadigmPlusAppConfig != null) &&
                            (this.m_oParadigmPlusAppConfig.CalculateStartYsVersion == CalculateStartYsVersions.ShelfPosition))
                        {
                            reorderpositions = false;
                        }

                    }
                    // EOF 6099

                    if (reorderpositions == true)
                    {
                        // When NumberWide is 1 or less, nothing is swapped.
                        if (NumberWide > 1)
                        {
                            // The names follow the new order: first is the current last window and
                            // moves to index 0, while last is the current first window and moves
                            // to the end. For example, windows A, B, C become C, B, A, and A, B
                            // becomes B, A.
                            AWindow first = grid.Windows[grid.Windows.Count - 1];
                            AWindow last = grid.Windows[0];

                            grid.Windows.Remove(first);
                            grid.Windows.Remove(last);

                            grid.Windows.Add(last);
                            grid.Windows.Insert(0, first);

                            // sanity, left and right are swapped also



                            if (first.LeftMull != null)
                            {
                                first.LeftMull.RightWindows.Remove(first);
                            }
                            // The new leftmost window is detached from its old left mull and
                            // linked to mulls[0] in both directions, so the mull's LeftWindows
                            // list agrees with the window's RightMull.
                            first.LeftMull = null;

                            // With no mulls, the leftmost window is left without a right mull.
                            if (this.mulls.Count > 0)
                            {
                                first.RightMull = this.mulls[0];
                                this.mulls[0].LeftWindows.Add(first);
                            }
                            else
                            {
                                first.RightMull = null;
                            }


                            // The same steps for the new rightmost window: it leaves its old right
                            // mull's LeftWindows and is linked to the last entry of mulls through
                            // its LeftMull and that mull's RightWindows.
                            if (last.RightMull != null)
                            {
                                last.RightMull.LeftWindows.Remove(last);
                            }
                            last.RightMull = null;

                            if (this.mulls.Count > 0)
                            {
                                last.LeftMull = this.mulls[mulls.Count - 1];
                                this.mulls[this.mulls.Count - 1].RightWindows.Add(last);
                            }
                        }
                    }
                }
				WindowClassLibTraceHelper.EndDebugTrace(this);
			} 
                
        }
		

        public sealed override GridPositionList GridPositions
        {
            get { return this.gridpositions; }
            set { this.gridpositions = value; }
        }

        /// <summary>
        /// Builds an in-memory windowsetstandard element holding the set's wsid and, for each
        /// window, its record ID, its grid positions and its standard ID. vmulls are appended only
        /// when MullsDefineStandard is true.
        /// </summary>
        public sealed override string GetStandardSerialization()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset GetStanardSerialization");

            StringBuilder b = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(b, XmlSettingHelper.GetSettings()))
			{
				writer.WriteStartElement("windowsetstandard");

				writer.WriteAttributeString("Version", "1");

				// wsid
				writer.WriteStartElement("wsid");
				writer.WriteAttributeString("Value", this.wsid.ToString());
				writer.WriteEndElement();

				// windows
				writer.WriteStartElement("windows");
				foreach (AWindow oWindow in this.Windows)
				{
					writer.WriteStartElement("window");
                    oWindow.WriteRecordID(writer);

					// gridpositions
					writer.WriteStartElement("gridpositions");
					foreach (GridPosition oGrid in oWindow.GridPositions)
					{
						writer.WriteStartElement("gridposition");
						// Each position becomes a gridposition element with col and row children
						// that carry Value attributes; column 2 and row 0 give col Value 2 and row
						// Value 0.
						writer.WriteStartElement("col", null);
						writer.WriteAttributeString("Value", oGrid.Column.ToString());
						writer.WriteEndElement();
						writer.WriteStartElement("row", null);
						writer.WriteAttributeString("Value", oGrid.Row.ToString());
						writer.WriteEndElement();
						writer.WriteEndElement();
					}
					writer.WriteEndElement();

					// standardid
					writer.WriteStartElement("standardid", null);
					writer.WriteAttributeString("Value", oWindow.GetStandardID().ToString());
					writer.WriteEndElement();

					// end it all
					writer.WriteEndElement();
				}
				writer.WriteEndElement();

                // The mulls are written with a newly created PKSerializationParams, not parameters
                // passed in by the caller.
                if (this.MullsDefineStandard)
                {
                    UnitConfigSerializationHelper.WriteMulls(writer, new PKSerializationParams(), this.vmulls, false,this.ParadigmPlusAppConfig,this.libraryobject);
                }

				// all done

				writer.WriteEndElement();
				// The writer is flushed and closed before b is read, so the builder holds all of
				// the XML.
				writer.Flush();
				writer.Close();
                WindowClassLibTraceHelper.EndDebugTrace(this);
				return b.ToString();
			}
		}

        /// <summary>
        /// Delegates with matching off, level 0 and mulls excluded, so only forHashCode and the app
        /// config shape the parameters.
        /// </summary>
        public sealed override string GetSerialization(bool forHashCode)
        {
            return GetSerialization(forHashCode, false, 0, false);
        }

        public sealed override string GetSerialization(bool forHashCode, bool UseBoneyardMatching, int iMatchingLevel, bool BoneyardIncludeMulls)
        {
            // Each call builds its own parameters, so nothing set here carries over to later
            // serializations.
            PKSerializationParams SerParams = new PKSerializationParams();
            SerParams.ForHashCode = forHashCode;
            // Without an app config, the matching flag keeps its default. The boneyard and
            // matching arguments are not passed into the parameters.
            if (m_oParadigmPlusAppConfig != null)
            {
                SerParams.ResolveADPStockUnitMatching = m_oParadigmPlusAppConfig.ResolveADPStockUnitMatching;
            }
            return GetSerialization(SerParams);
        }

        /// <summary>
        /// Creates an in-memory XML writer, lets the overload that takes the parameters and a
        /// writer write the content, and then returns the collected text.
        /// </summary>
        public sealed override string GetSerialization(PKSerializationParams SerParams)
        {
            StringBuilder b = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(b, XmlSettingHelper.GetSettings());

            GetSerialization(SerParams, writer);

            // Flush and Close come before b.ToString, so output still buffered in the writer is
            // included in the returned string.
            writer.Flush();
            writer.Close();

            return b.ToString();
        }
    }
}
