using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// This class is used to help syncronize mull and win mull objects
    /// </summary>
    public class SyncMullObjects
    {
        #region Helper Functions

        /// <summary>
        /// This function synchronizes two mulls.
        /// </summary>
        /// <param name="SourceWindowGroup">The window group the source mull belongs to, constrains on groups and subgroups</param>
        /// <param name="SourceMull">The Configurator Mull you're coming from.</param>
        /// <param name="TargetMull">The undeprecated Mull you're going to.</param>
        /// <param name="SyncID">If this is true, copy the ID from the start Mull. This is necessary when you're cloning
        /// a configured window group in the configurator.</param>
        public static bool SyncMullData(AWindowGroup SourceWindowGroup, Mull SourceMull, Mull TargetMull, bool SyncID)
        {
            //Constructing MullHelper
            MullHelper HelperObject = new MullHelper(TargetMull, SourceWindowGroup);

            //Initalizing variables using mirror settings query
            bool MirrorX = false;
            // MirrorY is passed to every tracked change below so the helper can apply the group's
            // mirror settings; the query result is not used to skip that.
            bool MirrorY = false;
            bool MirrorSettingsExist = HelperObject.GetMirrorSettings(out MirrorX, out MirrorY);

            #region First Syncronize the properties

            // When cloning a configured group, both the mull and its oPC must carry the source ID,
            // so the two assignments stay together.
            if (SyncID)
            {
                TargetMull.MullID = SourceMull.MullID;
                TargetMull.oPC.ID = TargetMull.MullID;
            }
            TargetMull.StartX = SourceMull.StartX;
            TargetMull.StartY = SourceMull.StartY;

            //Width and Height need to be synced in the right order.
            switch (TargetMull.MullOrientation)
            {
                // Only the length along the mull's run is copied: height for vertical, width for
                // horizontal. Other orientations copy neither.
                case MullOrientations.Vertical:
                    TargetMull.Height = SourceMull.Height;
                    break;
                case MullOrientations.Horizontal:
                    TargetMull.Width = SourceMull.Width;
                    break;
            }
            // The type change is tracked before the option and the value, and before the answer
            // lookup below, which keys on TargetMull.MullType.
            HelperObject.TrackMullTypeChange(SourceMull.MullType, MirrorY, true, AnsweredBy.Code);
            //Make sure source mull has an option or else GMD will throw a null reference exception
            if (SourceMull.SelectedMullOption != null)
            {
                HelperObject.TrackMullOptionChange(SourceMull.SelectedMullOption.MullID, MirrorY, true, AnsweredBy.Code);
            }
            #endregion First Syncronize the properties

            //Second Syncronizing Answer data.
            switch (TargetMull.QuestionType)
            {
                // With no CurrentAnswer on the source, an answered mull is left as it is.
                case MullQuestionTypes.Answered:
                    if (SourceMull.CurrentAnswer != null)
                    {
                        // Answers are matched by backend name within the target's mull type. A
                        // hidden match counts as no match.
                        MullAnswer oMullAns = TargetMull.Answers.FindByMullTypeBackendName(TargetMull.MullType, SourceMull.CurrentAnswer.BackendName);
                        if ((oMullAns != null) && oMullAns.Visible)
                        {
                            HelperObject.TrackMullValueChange(oMullAns, MirrorY, true, AnsweredBy.Code);
                        }
                        else
                        {
                            // Fallback: the first visible answer in list order.
                            foreach (MullAnswer oTmpAns in TargetMull.Answers)
                            {
                                if (oTmpAns.Visible)
                                {
                                    oMullAns = oTmpAns;
                                    break;
                                }
                            }
                            // If no answer is visible, oMullAns still holds the lookup result,
                            // which may be a hidden match or null.
                            if (oMullAns != null)
                            {
                                HelperObject.TrackMullValueChange(oMullAns, MirrorY, true, AnsweredBy.Code);
                            }
                            else
                            {
                                // Passing null tracks an empty answer on the target.
                                HelperObject.TrackMullValueChange(null as MullAnswer, MirrorY, true, AnsweredBy.Code);
                            }
                        }
                    }
                    break;
                // Numeric mulls take the source value as is.
                case MullQuestionTypes.FreeNumeric:
                    HelperObject.TrackMullValueChange(SourceMull.Value, MirrorY, true, AnsweredBy.Code);
                    break;
                // Mixed mulls prefer a visible answer with the same backend name and fall back to
                // the source's numeric value.
                case MullQuestionTypes.MultiChoiceAndFree:
                    MullAnswer oMullAnswer = (SourceMull.CurrentAnswer != null) ? TargetMull.Answers.FindByMullTypeBackendName(TargetMull.MullType, SourceMull.CurrentAnswer.BackendName) : null;
                    if ((oMullAnswer != null) && oMullAnswer.Visible)
                    {
                        HelperObject.TrackMullValueChange(oMullAnswer, MirrorY, true, AnsweredBy.Code);
                    }
                    else
                    {
                        HelperObject.TrackMullValueChange(SourceMull.Value, MirrorY, true, AnsweredBy.Code);
                    }
                    break;
            }
            // Callers get true whenever no exception is thrown.
            return true;
        }

        #endregion Helper Functions

    }   //end of class SyncMullObjects
}   //end of namespace ParadigmPlus
