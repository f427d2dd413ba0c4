/*
 * Reduces a window configuration in place to a standard set. Dimensions and questions whose IDs
 * are absent from the given StandardGroupQuestions are removed; kept dimensions have their answers
 * cleared, and every kept item is marked as a catalog default assignment. Filter handles the top
 * window fully: dimensions, window questions, grille application and grille pattern questions,
 * glass segments and questions, and wrapping questions. It then recurses into sub units through
 * FilterSubUnits, which covers only dimensions and window questions. Each pass collects IDs first
 * and removes them afterwards through small helpers that delete the first matching item.
 */
using System;
using System.Collections;

namespace WeltaRia
{
    public class clsWindowStandardSerializeFilter
    {
        private AWindow m_oW;
        private ArrayList m_oAL;
        /// <summary>
        /// When true, dimensions are left completely untouched, answers included, in the window and
        /// every sub unit.
        /// </summary>
        private Boolean m_bKeepAllDimensions;

        private StandardGroupQuestions m_StandardGroupQuestions;

        /// <summary>
        /// This overload always removes unlisted dimensions.
        /// </summary>
        public clsWindowStandardSerializeFilter(AWindow oW,
                                                ArrayList oAL,
                                                StandardGroupQuestions standardGroupQuestions)
        {
            m_oW = oW;
            m_oAL = oAL;
            m_StandardGroupQuestions = standardGroupQuestions;
            m_bKeepAllDimensions = false;
        }
        public clsWindowStandardSerializeFilter(AWindow oW,
                                                ArrayList oAL,
                                                Boolean KeepAllDimensions,
                                                StandardGroupQuestions standardGroupQuestions)
        {
            m_oW = oW;
            m_oAL = oAL;
            m_bKeepAllDimensions = KeepAllDimensions;
            m_StandardGroupQuestions = standardGroupQuestions;
        }
        public void Filter()
        {
            // IDs are gathered during enumeration and removed in a second loop, so no collection
            // is changed while it is being iterated.
            ArrayList arrToBeRemoveds = new ArrayList();
            ArrayList arrToRemove = new ArrayList();

            // Remove the Dimensions.
            if (!m_bKeepAllDimensions)
                foreach (Dimension oD in m_oW.Dimensions)
                {
                    // Answers are cleared on every dimension, including the ones that stay.
                    oD.Answers.Clear();

                    if (m_StandardGroupQuestions.Dimensions.Contains(oD.DimensionID))
                    {
                        oD.AnsweredBy = AnsweredBy.CatalogDefaultAssignment;
                    }
                    else
                    {
                      arrToBeRemoveds.Add(oD.DimensionID);
                    }
                }

            foreach (Guid gID in arrToBeRemoveds)
            {
                RemoveMeDimension(m_oW, gID);
            }

            // Remove the non selected Questions.
            foreach (QuestionGroup oQG in m_oW.QuestionGroups)
                foreach (Question oQ in oQG.Questions)
                {
                    // Window questions keep their answers; only their AnsweredBy value changes.
                    if (this.m_StandardGroupQuestions.Questions.Contains(oQ.QuestionID))
                    {
                        oQ.AnsweredBy = AnsweredBy.CatalogDefaultAssignment;
                    }
                    else
                    {
                        arrToRemove.Add(oQ.QuestionID);
                    }
                }

            foreach (Guid gID in arrToRemove)
            {
                RemoveMeQuestion(m_oW, gID);
            }

            // Only the first standard entry whose ID equals the window's grille application GAI is
            // applied. If none matches, every grille application question is kept untouched.
            if (m_oW.Grilleapp != null)
            {
                arrToRemove = new ArrayList();

                foreach (StandardGrilleQuestion sgq in this.m_StandardGroupQuestions.GrilleAppQuestions)
                {
                    if (sgq.ID == m_oW.Grilleapp.GAI)
                    {
                        foreach (Question oQ in m_oW.Grilleapp.Questions)
                        {
                            //load the arraylist with all the questions... then remove the Unwanted ones

                            if (sgq.Questions.Contains(oQ.QuestionID))
                            {
                                oQ.AnsweredBy = AnsweredBy.CatalogDefaultAssignment;
                            }
                            else
                            {
                                arrToRemove.Add(oQ.QuestionID);
                            }
                        }

                        foreach (Guid gID in arrToRemove)
                        {
                            RemoveMeGrilleAppQuestion(m_oW, gID);
                        }
                        break;
                    }
                }
            }

            if (m_oW.Grillepattern != null)
            {
                foreach (StandardGrilleQuestion sgq in this.m_StandardGroupQuestions.GrillePatternQuestions)
                {
                    // Same rule as for the grille application, keyed on the pattern's GPI.
                    if (sgq.ID == m_oW.Grillepattern.GPI)
                    {
                        arrToRemove = new ArrayList();
                        foreach (Question oQ in m_oW.Grillepattern.Questions)
                        {
                                if (sgq.Questions.Contains(oQ.QuestionID))
                                {
                                    oQ.AnsweredBy = AnsweredBy.CatalogDefaultAssignment;
                                }
                                else
                                {
                                    arrToRemove.Add(oQ.QuestionID);
                                }
                        }

                        foreach (Guid gID in arrToRemove)
                        {
                            RemoveMeGrillePatternQuestion(m_oW, gID);
                        }
                        break;
                    }
                }
            }

            // remove all the segments
            foreach (Glass oG in m_oW.glass)
            {
                // Segments and offsets are cleared on every glass, whether or not a grille pattern
                // exists.
                oG.DOSegments.Clear();
                oG.GlassSegments.Clear();
                oG.Offsets.Clear();

                // iterate through the grille pattern questions to see
                // if any of the questions are the same as the glass questions.
                // if they are, keep them; otherwise remove them.

                if (m_oW.Grillepattern != null)
                {
                    // This runs after the grille pattern questions were filtered, so a glass
                    // question survives only if its BackendName, not its ID, matches one of the
                    // remaining pattern questions. Without a grille pattern, all glass questions
                    // are kept.
                    arrToRemove = new ArrayList();

                    foreach (Question oQ in oG.Questions)
                    {
                        Boolean bMatch = false;

                        foreach (Question oQTemp in m_oW.Grillepattern.Questions)
                        {
                            if (oQ.BackendName == oQTemp.BackendName)
                            {
                                oQ.AnsweredBy = AnsweredBy.CatalogDefaultAssignment;
                                bMatch = true; break;
                            }
                        }
                        if (!bMatch)
                        {
                            arrToRemove.Add(oQ.QuestionID);
                        }
                    }

                    foreach (Guid gID in arrToRemove)
                    {
                        RemoveGlassQuestion(oG, gID);
                    }
                }
            }

            // Remove the non selected Wrap Questions.
            arrToRemove = new ArrayList();
            // The wrapping questions come from the window's parent wrapping and are checked
            // against the WrapQuestions list.
            foreach (QuestionGroup oQG in m_oW.ParentWrapping.QuestionGroups)
                foreach (Question oQ in oQG.Questions)
                {
                    if (this.m_StandardGroupQuestions.WrapQuestions.Contains(oQ.QuestionID))
                    {
                        oQ.AnsweredBy = AnsweredBy.CatalogDefaultAssignment;
                    }
                    else
                    {
                        arrToRemove.Add(oQ.QuestionID);
                    }
                }

            foreach (Guid gID in arrToRemove)
            {
                RemoveMeWrapQuestion(m_oW.ParentWrapping, gID);
            }

            // Recurse on the windows.
            if (m_oW.SubUnits != null && m_oW.SubUnits.Count > 0)
            {
                // Sub units get the smaller FilterSubUnits pass, so their grille, glass and
                // wrapping data are not changed here.
                foreach (AWindow oSubWindow in m_oW.SubUnits)
                {
                    FilterSubUnits(oSubWindow);
                }
            }
        }
        /// <summary>
        /// Applies the dimension and window-question rules of Filter to one window, then recurses
        /// through its own sub units to any depth.
        /// </summary>
        private void FilterSubUnits(AWindow oWindow)
        {
            ArrayList arrToBeRemoveds = new ArrayList();
            ArrayList arrToRemove = new ArrayList();
            // Remove the Dimensions.
            if (!m_bKeepAllDimensions)
                foreach (Dimension oD in oWindow.Dimensions)
                {
                    oD.Answers.Clear();

                    if (m_StandardGroupQuestions.Dimensions.Contains(oD.DimensionID))
                    {
                        oD.AnsweredBy = AnsweredBy.CatalogDefaultAssignment;
                    }
                    else
                    {
                        arrToBeRemoveds.Add(oD.DimensionID);
                    }
                }

            foreach (Guid gID in arrToBeRemoveds)
            {
                RemoveMeDimension(oWindow, gID);
            }

            // Remove the non selected Questions.
            foreach (QuestionGroup oQG in oWindow.QuestionGroups)
                foreach (Question oQ in oQG.Questions)
                {
                    if (this.m_StandardGroupQuestions.Questions.Contains(oQ.QuestionID))
                    {
                        oQ.AnsweredBy = AnsweredBy.CatalogDefaultAssignment;
                    }
                    else
                    {
                        arrToRemove.Add(oQ.QuestionID);
                    }
                }

            foreach (Guid gID in arrToRemove)
            {
                RemoveMeQuestion(oWindow, gID);
            }

            // Recurse on the windows.
            if (oWindow.SubUnits != null && oWindow.SubUnits.Count > 0)
            {
                foreach (AWindow oSubWindow in oWindow.SubUnits)
                {
                    FilterSubUnits(oSubWindow);
                }
            }
        }
        private void RemoveMeWrapQuestion(MIREVELWrapping wrap, Guid gID)
        {
            // Removes only the first question with this ID, searching the groups in order, so an
            // ID queued twice removes one question per call. Returning right after Remove means
            // enumeration never continues over the changed list.
            foreach (QuestionGroup oQG in wrap.QuestionGroups)
            {
                foreach (Question oQ in oQG.Questions)
                {
                    if (oQ.QuestionID == gID)
                    {
                        oQG.Questions.Remove(oQ);
                        return; // done
                    }
                }
            }
        }
        /// <summary>
        /// Same first-match search and early return, over the window's own question groups.
        /// </summary>
        private void RemoveMeQuestion(AWindow oW, Guid gID)
        {
            foreach (QuestionGroup oQG in oW.QuestionGroups)
            {
                foreach (Question oQ in oQG.Questions)
                {
                    if (oQ.QuestionID == gID)
                    {
                        oQG.Questions.Remove(oQ);
                        return; // done
                    }
                }
            }
        }

        /// <summary>
        /// Removes the first glass question with this ID and stops, leaving any later duplicate.
        /// </summary>
        private void RemoveGlassQuestion(Glass g, Guid gID)
        {
            foreach (Question oQ in g.Questions)
            {
                if (oQ.QuestionID == gID)
                {
                    g.Questions.Remove(oQ);
                    return;
                }
            }
        }

        private void RemoveMeGrilleAppQuestion(AWindow oW, Guid gID)
        {
            foreach (Question oQ in oW.Grilleapp.Questions)
            {
                if (oQ.QuestionID == gID)
                {
                    oW.Grilleapp.Questions.Remove(oQ);
                    return;
                }
            }
        }
        private void RemoveMeGrillePatternQuestion(AWindow oW, Guid gID)
        {
            foreach (Question oQ in oW.Grillepattern.Questions)
            {
                if (oQ.QuestionID == gID)
                {
                    oW.Grillepattern.Questions.Remove(oQ);
                    return;
                }
            }
        }
        /// <summary>
        /// Deletes the first dimension with this ID and stops before the changed list is enumerated
        /// further.
        /// </summary>
        private void RemoveMeDimension(AWindow oW, Guid gID)
        {
            foreach (Dimension oD in oW.Dimensions)
            {
                if (oD.DimensionID == gID)
                {
                    oW.Dimensions.Remove(oD);
                    return;
                }
            }
        }

        private Boolean HasMatch(Guid gID, ArrayList oAL)
        {
            Boolean b = false;
            if (oAL.Contains(gID)) b = true;
            return b;
        }
    }
}
