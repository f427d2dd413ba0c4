/*
 * Carries IDs and line-item data from existing mull window groups onto freshly generated ones, and
 * rebuilds the horizontal mulls above rows of window sets where vertical mulls split them.
 * SyncMullGroups pairs each new group with an old one by shared window IDs. When that fails it
 * falls back to an alternative grouping list and to original group IDs. It then hands each pair to
 * SyncMullGroup, which copies fields and question answers. Original IDs come from
 * m_oOriginalMWGsDuringBrandChange, which CopyLineItemInfoOnBrandChange fills and
 * GetNextIDFromOriginalMWGs consumes from the front. ModifyHMulls first predicts the mull count
 * with ModifyHMullsCount and rebuilds only when the count differs, walking each row left to right
 * with the grid neighbour lookups further down.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using System.Windows.Forms;
using System.Xml.XPath;


using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public partial class WindowGroup : AWindowGroup
    {

        /// <summary>
        /// Gives each new group the ID and line-item data of the old group it corresponds to, so
        /// regenerated groups keep their identity. A match is any shared window ID. One old group
        /// can feed several new groups, but its ID goes only to the first new group that claims it
        /// while it is still unclaimed. New groups sharing no window are handled last, by handing
        /// out leftover old IDs in order.
        /// </summary>
        private void SyncMullGroups(MullWindowGroupList oldGroups, MullWindowGroupList newGroups, // New WindowGroups contains the correct set of LineItems. Only update matching LineItems.
                                    bool considerOldAlternativeGrouping) // Mulled wrap units, when listening to Brand Changes has a fixed position AND groups (Even though the mulls still move around from side to side at different levels)
        {
            // Nothing to copy from, so new groups keep whatever IDs they were generated with.
            if (oldGroups.Count == 0)
                return;

            // The one-to-one case skips window matching: the single old group passes its ID and
            // data on even when no window IDs are shared.
            if (oldGroups.Count == 1 && newGroups.Count == 1)
            {
                AMullWindowGroup mNew = newGroups[0];
                AMullWindowGroup mOld = oldGroups[0];

                mNew.ID = mOld.ID;

                SyncMullGroup(mOld, mNew, true);

                return;
            }

            // Despite its name it holds the old groups not yet claimed; a group leaves the list
            // once its ID has gone to a new group, which keeps any old ID from being handed out
            // twice.
            List<AMullWindowGroup> NewList = new List<AMullWindowGroup>(oldGroups.Count); // List of Old WindowGroups. Trying to remove WindowGroups that match brands we're syncing with.
            foreach (AMullWindowGroup mg in oldGroups)
                NewList.Add(mg);

            List<AMullWindowGroup> OldAlternativeGroupingList; // List of Alternative (Listen to Mulls Separately grouping) Old WindowGroups. Trying to remove WindowGroups that match brands we're syncing with.
            // Alternative groups whose IDs already belong to an old group are left out, so their
            // IDs are not offered a second time; without considerOldAlternativeGrouping the list
            // stays empty.
            if (considerOldAlternativeGrouping && m_oMWGListIfListenToWrapSeparately != null)
            {
                OldAlternativeGroupingList = new List<AMullWindowGroup>();
                foreach (AMullWindowGroup mwg in m_oMWGListIfListenToWrapSeparately)
                {
                    if (!NewList.Exists(mg => mg.ID == mwg.ID))
                        OldAlternativeGroupingList.Add(mwg);
                }
            }
            else
                OldAlternativeGroupingList = new List<AMullWindowGroup>();

            List<AMullWindowGroup> Extra = new List<AMullWindowGroup>(newGroups.Count); // List to capture WindowGroups that we cannot find a WindowGroup to sync with.

            foreach (AMullWindowGroup m1 in newGroups) // Match Windowset brands. Only update line items.
            {
                AMullWindowGroup m2 = null;
                // Stays Guid.Empty unless an alternative group supplies an ID; Empty is tested
                // below as nothing found.
                Guid MWGIDFromAlt = Guid.Empty; // If we need an ID for this Mull Wind Group (m1)
                // First pass: the first unclaimed old group containing any window of m1. A null
                // result from Windows[id] is treated as the window not being in that group.
                foreach (AMullWindowGroup mg in NewList) // Find equality -> If yes, take the ID and remove m1 from the list m2 is in
                {
                    foreach (AWindow w in m1.Windows)
                    {
                        if (mg.Windows[w.ID] != null)
                        {
                            m2 = mg;
                            break;
                        }
                    }

                    if (m2 != null)
                        break;
                }

                // Second pass, run only when no unclaimed old group matched: record the ID of the
                // first alternative group sharing a window with m1. m2 stays null, so the ID is
                // only used if the next pass finds a group to copy data from.
                if (m2 == null & considerOldAlternativeGrouping)
                {
                    for (int i = 0; i < OldAlternativeGroupingList.Count; i++) // Find equality -> If yes, take the ID and remove m1 from the list m2 is in
                    {
                        foreach (AWindow w in m1.Windows)
                        {
                            if (OldAlternativeGroupingList[i].Windows[w.ID] != null)
                            {
                                MWGIDFromAlt = OldAlternativeGroupingList[i].ID;
                                break;
                            }
                        }

                        if (MWGIDFromAlt != Guid.Empty)
                            break;
                    }
                }

                // Third pass: fall back to old groups already claimed by an earlier new group, so
                // m1 can still copy their data without taking their ID. Example: old G1 holds
                // windows A and B, new N1 holds A and N2 holds B; N1 takes G1's ID in the first
                // pass, and N2 then finds G1 here.
                if (m2 == null)
                {
                    foreach (AMullWindowGroup mg in oldGroups) // Find equality -> If yes, take the ID and remove m1 from the list m2 is in
                    {
                        if (!NewList.Contains(mg))
                        {
                            foreach (AWindow w in m1.Windows)
                            {
                                if (mg.Windows[w.ID] != null)
                                {
                                    m2 = mg;
                                    break;
                                }
                            }

                            if (m2 != null)
                                break;
                        }
                    }
                }

                if (m2 != null)
                {
                    // With the setting that keeps groups with and without mulls apart, a matched
                    // old group whose window ID list differs from m1 still supplies data but not
                    // its ID. An alternative group with exactly m1's windows is then looked up to
                    // supply the ID instead.
                    bool RemoveBrandedMWGWindows = false;
                    if (m_bLookAtWrapUnitSeparatelyForLastGenerate && m_oParadigmPlusAppConfig.DoNotSyncMWGsWithMullsAndWithoutMulls)
                    {
                        RemoveBrandedMWGWindows = !HaveIdenticalWindowIDs(m1, m2);
                        if (RemoveBrandedMWGWindows && considerOldAlternativeGrouping && m_oMWGListIfListenToWrapSeparately != null)
                        {
                            foreach (AMullWindowGroup mg in m_oMWGListIfListenToWrapSeparately)
                            {
                                if (HaveIdenticalWindowIDs(m1, mg))
                                {
                                    MWGIDFromAlt = mg.ID;
                                    break;
                                }
                            }
                        }
                    }
                    // ID precedence: the matched unclaimed old group, then an alternative-group
                    // ID, then the next unused original ID from a brand change. The last is only
                    // tried when an original list exists and is a different instance from
                    // oldGroups.
                    if (NewList.Contains(m2))
                    {
                        if (!RemoveBrandedMWGWindows)
                            m1.ID = m2.ID;
                        else if (MWGIDFromAlt != Guid.Empty)
                            m1.ID = MWGIDFromAlt;
                        // Removing m2 marks it claimed, so later new groups can only reach it
                        // through the third pass.
                        NewList.Remove(m2);
                    }
                    else if (MWGIDFromAlt != Guid.Empty)
                    {
                        if (!RemoveBrandedMWGWindows)
                            m1.ID = MWGIDFromAlt;
                        // The alternative entry is dropped so no later new group picks up the same
                        // ID.
                        for (int i = 0; i < OldAlternativeGroupingList.Count; i++)
                        {
                            if (OldAlternativeGroupingList[i].ID == MWGIDFromAlt)
                            {
                                OldAlternativeGroupingList.RemoveAt(i);
                                break;
                            }
                        }
                    }
                    else if (!RemoveBrandedMWGWindows && m_oOriginalMWGsDuringBrandChange != null && m_oOriginalMWGsDuringBrandChange != oldGroups)
                    {
                        Guid id = GetNextIDFromOriginalMWGs(oldGroups);
                        if (id != Guid.Empty)
                            m1.ID = id;
                    }

                    // Data flows from the matched old group into m1, whatever ID m1 ended up with.
                    SyncMullGroup(m2, m1, true);
                }
                else
                {
                    Extra.Add(m1); // Were unable to find a WindowGroup to update from, add to list and handle later
                }
            }

            // We have matched most of the Mull Window Groups (created later -> m1) from MWGs already in our WindowGroup (m2). Did not match over extra MWGs (Created later)
            foreach (AMullWindowGroup m1 in Extra)
            {
                AMullWindowGroup m2 = null; // Hopefully we can match a previously matched MWG (from our WindowGroup) if we run out of MWG above in the first loop. If more than one extra MWG.

                // Leftover unclaimed old groups are handed out in list order, regardless of window
                // content, and supply both ID and data.
                if (NewList.Count != 0)
                {
                    m2 = NewList[0];
                    NewList.RemoveAt(0);
                    m1.ID = m2.ID;
                }
                else
                {
                    // With none left, the first old group supplies data only; oldGroups cannot be
                    // empty here because of the early return. The ID comes from the original
                    // brand-change list if one is still available, otherwise m1 keeps its own.
                    m2 = oldGroups[0];
                    if (m_oOriginalMWGsDuringBrandChange != null && m_oOriginalMWGsDuringBrandChange != oldGroups)
                    {
                        Guid id = GetNextIDFromOriginalMWGs(oldGroups);
                        if (id != Guid.Empty)
                            m1.ID = id;
                    }
                }

                SyncMullGroup(m2, m1, true);
            }
        }

        /// <summary>
        /// Removes entries from the front of the original-group list until one has an ID that is
        /// neither in oldGroups nor in the alternative grouping. It returns that ID, or Guid.Empty
        /// when the list runs out. Entries that are skipped are consumed too. The field must not be
        /// null on entry; both callers check it first.
        /// </summary>
        private Guid GetNextIDFromOriginalMWGs(MullWindowGroupList oldGroups)
        {
            Guid ID = Guid.Empty;
            while (m_oOriginalMWGsDuringBrandChange.Count != 0)
            {
                Guid GuidFromOriginalMWGs = m_oOriginalMWGsDuringBrandChange[0].ID;
                m_oOriginalMWGsDuringBrandChange.RemoveAt(0);

                if (oldGroups[GuidFromOriginalMWGs] == null && (m_oMWGListIfListenToWrapSeparately == null || m_oMWGListIfListenToWrapSeparately[GuidFromOriginalMWGs] == null))
                {
                    ID = GuidFromOriginalMWGs;
                    break;
                }
            }

            // Nulling the exhausted list makes the callers' null checks skip any further lookups.
            if (m_oOriginalMWGsDuringBrandChange.Count == 0)
                m_oOriginalMWGsDuringBrandChange = null;

            return ID;
        }

        /// <summary>
        /// Compares window IDs position by position in enumeration order, so the same windows in
        /// another order count as different. Equal counts must match fully. With different counts,
        /// both above one, only the shorter length is compared: {A,B,C} against {A,B} is identical,
        /// but {A} against {A,B} is not. A null m2 gives false; two empty groups give true.
        /// </summary>
        private bool HaveIdenticalWindowIDs(AMullWindowGroup m1, AMullWindowGroup m2)
        {
            bool NoMatch = false;
            if (m2 != null)
            {
                if (m2.Windows.Count == m1.Windows.Count)
                {
                    IEnumerator w = m2.Windows.GetEnumerator();
                    IEnumerator w1 = m1.Windows.GetEnumerator();
                    w.Reset();
                    w1.Reset();
                    while (!NoMatch && w.MoveNext())
                    {
                        // Counts are equal in this branch, so w1 has an element whenever w does.
                        w1.MoveNext();
                        NoMatch = ((AWindow)w.Current).ID != ((AWindow)w1.Current).ID;
                    }
                }
                else if (m2.Windows.Count > 1 && m1.Windows.Count > 1)
                {
                    IEnumerator w = m2.Windows.GetEnumerator();
                    IEnumerator w1 = m1.Windows.GetEnumerator();
                    w.Reset();
                    w1.Reset();
                    while (!NoMatch && w.MoveNext())
                    {
                        // When m1 runs out first, the remaining windows of m2 are not compared and
                        // cannot cause a mismatch.
                        if (w1.MoveNext())
                            NoMatch = ((AWindow)w.Current).ID != ((AWindow)w1.Current).ID;
                    }
                }
                else
                    NoMatch = true;
            }
            else
                NoMatch = true;

            return !NoMatch;
        }
        /// <summary>
        /// Copies line-item settings from the old group om onto the new group m. When the two are
        /// on different brands, brand-specific data such as product code, branches, BOM, warranties
        /// and question answers is left as the new brand generated it. Pricing, taxes, comments and
        /// status flags are carried over in both cases.
        /// </summary>
        protected virtual void SyncMullGroup(AMullWindowGroup om, AMullWindowGroup m, bool SyncAnswers)
        {
            bool IsChangingBrand = om.DataAccess.CurrentBrandID != m.DataAccess.CurrentBrandID;
            // Custom process choices survive a brand change only when the user picked them
            // explicitly.
            if ((!IsChangingBrand || om.CommonDLL.UserSelectedCustomProcess))
            {
                m.CommonDLL.CustomProcess = om.CommonDLL.CustomProcess;
                m.CommonDLL.UserSelectedCustomProcess = om.CommonDLL.UserSelectedCustomProcess;
                m.CommonDLL.CustomProcessComment = om.CommonDLL.CustomProcessComment;
            }
            if (!IsChangingBrand)
            {
                // Rotation comes from this window group, not from om.
                m.CommonDLL.RotationAngle = this.RotationAngle;
                m.CommonDLL.ProductCode = om.CommonDLL.ProductCode;
            }
            m.CommonDLL.CustomProcessComplete = om.CommonDLL.CustomProcessComplete;
            m.CommonDLL.CustomProcessApproved = om.CommonDLL.CustomProcessApproved;

            if (!IsChangingBrand)
            {
                m.CommonDLL.ManufacturingBranchName = om.CommonDLL.ManufacturingBranchName;
                m.CommonDLL.ShippingBranchName = om.CommonDLL.ShippingBranchName;
            }
            m.CommonDLL.CurrentCPDealerPrice = om.CommonDLL.CurrentCPDealerPrice;
            m.CommonDLL.CurrentCPDealerPriceOverride = om.CommonDLL.CurrentCPDealerPriceOverride;
            m.CommonDLL.Tax1 = om.CommonDLL.Tax1;
            m.CommonDLL.Tax2 = om.CommonDLL.Tax2;
            m.CommonDLL.Tax3 = om.CommonDLL.Tax3;
            m.CommonDLL.Tax4 = om.CommonDLL.Tax4;
            if (!IsChangingBrand)
            {
                m.CommonDLL.CustomerTaxable = om.CommonDLL.CustomerTaxable;
                m.CommonDLL.DealerTaxable = om.CommonDLL.DealerTaxable;
                m.CommonDLL.CustomerTaxableLocked = om.CommonDLL.CustomerTaxableLocked;
                m.CommonDLL.DealerTaxableLocked = om.CommonDLL.DealerTaxableLocked;

                m.CommonDLL.Commissionable = om.CommonDLL.Commissionable;
            }
            else
            {
                // On a brand change the lock flags themselves are not copied, only the taxable
                // values that the old group had not locked; a locked value keeps what the new
                // brand set.
                if (!om.CommonDLL.CustomerTaxableLocked)
                    m.CommonDLL.CustomerTaxable = om.CommonDLL.CustomerTaxable;
                if (!om.CommonDLL.DealerTaxableLocked)
                    m.CommonDLL.DealerTaxable = om.CommonDLL.DealerTaxable;
            }

            m.CommonDLL.MarkupDate = om.CommonDLL.MarkupDate;
            m.CommonDLL.IsRemake = om.CommonDLL.IsRemake;
            m.CommonDLL.OriginalOrderNumber = om.CommonDLL.OriginalOrderNumber;

            if (!IsChangingBrand)
            {
                m.CommonDLL.LineItemExtraField3 = om.CommonDLL.LineItemExtraField3;
                m.CommonDLL.LineItemExtraField4 = om.CommonDLL.LineItemExtraField4;
                m.CommonDLL.AdditionalLinesOriginal = om.CommonDLL.AdditionalLinesOriginal;
                m.CommonDLL.BOMXML = om.CommonDLL.BOMXML;
                m.CommonDLL.Installable = om.CommonDLL.Installable;
                m.CommonDLL.InstallationCharge = om.CommonDLL.InstallationCharge;
                m.CommonDLL.IsScreen = om.CommonDLL.IsScreen;
                m.CommonDLL.IsDoor = om.CommonDLL.IsDoor;
                m.CommonDLL.HasPKCustomSetupCharge = om.CommonDLL.HasPKCustomSetupCharge;
                m.CommonDLL.PKCustomSetupChargeName = om.CommonDLL.PKCustomSetupChargeName;

                m.ThroughMulls = om.ThroughMulls;
            }

            m.CommonDLL.CommentRoomField = om.CommonDLL.CommentRoomField;
            m.CommonDLL.CommentRoomFieldEdited = om.CommonDLL.CommentRoomFieldEdited;
            m.CommonDLL.SharedCustomAppData = om.CommonDLL.SharedCustomAppData;
            m.CommonDLL.ForCopy = om.CommonDLL.ForCopy;

            if (!IsChangingBrand)
            {
                m.CommonDLL.ClientStockUnitID = om.CommonDLL.ClientStockUnitID;
                m.CommonDLL.PKGeneratedLineID = om.CommonDLL.PKGeneratedLineID;

                // m gets the result of Clone rather than om's list reference; a null list stays
                // null.
                m.CommonDLL.WarrantiesAssigned = om.CommonDLL.WarrantiesAssigned == null ? null : (LineItemWarrantyList)om.CommonDLL.WarrantiesAssigned.Clone();
            }

            m.CommonDLL.SpecialOrderBOM = om.CommonDLL.SpecialOrderBOM;

            m.CommonDLL.Cancelled = om.CommonDLL.Cancelled;

            if (!IsChangingBrand)
            {
                m.CommonDLL.PKPreFinished = om.CommonDLL.PKPreFinished;
                m.CommonDLL.PricingComplete = om.CommonDLL.PricingComplete;

                m.CommonDLL.PKExtendedInstallWarranty = om.CommonDLL.PKExtendedInstallWarranty;

                m.CommonDLL.SentToBackendSystem = om.CommonDLL.SentToBackendSystem;
            }

            m.OnceSpecialOrderApproved = om.OnceSpecialOrderApproved;

            // Groups are matched by BackendName and questions by QuestionID. Groups or questions
            // missing on m, and questions whose type changed, are skipped. Types outside the three
            // handled kinds copy nothing.
            if (SyncAnswers && !IsChangingBrand) // Only update Questions if we're not changing brands. No reason to update Questions.
            {
                foreach (QuestionGroup qgo in (ZALDETIAArrayList3)om.WrappingDLL.QuestionGroups)
                {
                    QuestionGroup qg = m.WrappingDLL.QuestionGroups[qgo.BackendName];
                    if (qg != null)
                    {
                        qg.CurrentState = qgo.CurrentState;

                        foreach (Question qo in (ZALDETIAArrayList3)qgo.Questions)
                        {
                            Question q = qg.Questions[qo.QuestionID];
                            if (q != null && qo.QuestionType == q.QuestionType)
                            {
                                switch (q.QuestionType)
                                {
                                    case QuestionTypes.FreeNumeric:
                                        q.AnsweredBy = qo.AnsweredBy;
                                        q.CurrentFloatValue = qo.CurrentFloatValue;
                                        q.Locked = qo.Locked;
                                        q.Visible = qo.Visible;
                                        q.StopType = qo.StopType;
                                        break;
                                    case QuestionTypes.FreeText:
                                        q.AnsweredBy = qo.AnsweredBy;
                                        q.CurrentStringValue = qo.CurrentStringValue;
                                        q.Locked = qo.Locked;
                                        q.Visible = qo.Visible;
                                        q.StopType = qo.StopType;
                                        break;
                                    case QuestionTypes.MultiChoiceNumeric:
                                    case QuestionTypes.MultiChoiceText:
                                        q.AnsweredBy = qo.AnsweredBy;
                                        if (qo.CurrentAnswer != null)
                                        {
                                            // The answer is looked up in m's own question by
                                            // BackendName, so m never points at an Answer owned by
                                            // om; if that choice no longer exists, the current
                                            // answer is left as it is.
                                            Answer a = q.Answers[qo.CurrentAnswer.BackendName];
                                            if (a != null)
                                                q.CurrentAnswer = a;
                                        }
                                        q.Locked = qo.Locked;
                                        q.Visible = qo.Visible;
                                        q.StopType = qo.StopType;
                                        break;
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Prepares this group to take over from original during a brand change. The ID is
        /// inherited, the original mull group list is queued in m_oOriginalMWGsDuringBrandChange
        /// for SyncMullGroups to draw IDs from, and additional line IDs are carried across. The
        /// queue is reset first so IDs from an earlier brand change are not reused.
        /// </summary>
        public sealed override void CopyLineItemInfoOnBrandChange(AWindowGroup original)
        {
            m_oOriginalMWGsDuringBrandChange = null; // Reset
            if (original != null)
            {
                this.ID = original.ID;

                // When mullwindowgroup is already set, only the ID is taken and the queue stays
                // null.
                if (this.mullwindowgroup != null)
                    return;

                // Go off brandchange.m_oMWGListIfListenToWrapSeparately because it will contain GUIDs if we need to listen to MWGs separately for last generate even if we don't right now.
                WindowGroup owg = original as WindowGroup;
                if (owg != null)
                    m_oOriginalMWGsDuringBrandChange = owg.m_oMWGListIfListenToWrapSeparately;

                // Falls back to the original's current mull groups when it has no alternative list
                // or that list is empty.
                if (m_oOriginalMWGsDuringBrandChange == null || m_oOriginalMWGsDuringBrandChange.Count == 0)
                    m_oOriginalMWGsDuringBrandChange = original.aMullWindowGroups;

                // GetNextIDFromOriginalMWGs removes entries from this new list instance as it
                // hands out IDs.
                if (m_oOriginalMWGsDuringBrandChange != null)
                    m_oOriginalMWGsDuringBrandChange = new MullWindowGroupList(m_oOriginalMWGsDuringBrandChange);

                AdditionalLinesIDs.Clear();
                AdditionalLinesIDs.AddRange(original.AdditionalLinesIDs);

                // Original additional lines are copied only within the same brand; the IDs are
                // copied in either case.
                if (original.DataAccess.CurrentBrandID == this.DataAccess.CurrentBrandID)
                {
                    AdditionalLinesOriginal.Clear();
                    AdditionalLinesOriginal.AddRange(original.AdditionalLinesOriginal);
                }
            }
        }

        /// <summary>
        /// Pushes this group's discount, promotion and warranty lists onto mg and, recursively,
        /// onto every descendant in Children; all of them receive the same list references.
        /// </summary>
        private void SetDiscounts(AMullWindowGroup mg)
        {
            mg.CommonDLL.AvailableDiscountInfos = m_AvailableDiscounts;
            mg.CommonDLL.AvailablePromotions = m_AvailablePromotions;
            mg.CommonDLL.WarrantiesAvailable = m_lWarrantiesAvailable;
            foreach (AMullWindowGroup childMWG in mg.Children)
                SetDiscounts(childMWG);
        }


        /// <summary>
        /// Rebuilds the horizontal mulls above rows of window sets. Each vertical mull whose type
        /// splits the lower mull type starts a new horizontal mull; otherwise the current run is
        /// extended. This runs only for the Original start-Y calculation, with
        /// SplitHMullsBasedOnVMulls enabled and every window set one high. When the current count
        /// already equals the one ModifyHMullsCount predicts, the rebuild is skipped, but
        /// RemoveRogueMulls and ResetMullToWindowReferences still run.
        /// </summary>
        private void ModifyHMulls(bool LookAtWrapUnitSeparately)
        {
            if (this.m_eCalculateStartYsVersion != CalculateStartYsVersions.Original)
                return;

            if (this.ParadigmPlusAppConfig == null || !this.ParadigmPlusAppConfig.SplitHMullsBasedOnVMulls)
                return;

            if (!AllWindowSetsAreOneHigh())
                return;

            int PreMullCount = HorizontalMullsCount();

            // Get all the lower left windowset in this window group. // The NumberHigh cannot be > 1 because we don't handle that inside windowset yet.
            List<AWindowset> lLowerLeftWindowsets = new List<AWindowset>(this.windowSets.Count);
            foreach (AWindowset ws in this.windowSets)
            {
                // A row start is a window set with something above it and either no left mull or
                // no left neighbour in the same top row that already carries top mulls.
                if (!TopMostWindowSet(ws) && HasUpperWindowset(ws))
                {
                    if (!HasLeftWindowSet(ws) || GetLeftWindowsetForTopMull(ws) == null)
                        lLowerLeftWindowsets.Add(ws);
                }
            }

            // Comparing the counts skips the rebuild when the existing mulls already come to the
            // predicted number.
            int ExpectedAPP = ModifyHMullsCount(lLowerLeftWindowsets);
            if (PreMullCount != ExpectedAPP)
            {
                foreach (AWindowset LowerLeftWindowset in lLowerLeftWindowsets)
                {
                    Mull lowerMull = ModifyMullCollection(LowerLeftWindowset);
                    Mull upperMull = null;
                    AWindowset ws = LowerLeftWindowset;
                    AWindowset LeftWS = null;
                    do
                    {
                        // A window set begins a new mull when it is the first in its row, or when
                        // its top edge differs from its left neighbour's beyond five decimals. It
                        // also begins one when its left mull reaches above it, or that mull's type
                        // splits the lower mull. Otherwise upperMull carries over from the
                        // previous set and is widened below.
                        bool NewTopMull = LeftWS == null || !GeneralMath.EqualWithinFiveDecimals(LeftWS.EndY, ws.EndY);
                        if (!NewTopMull)
                        {
                            NewTopMull = ws.LeftMull.EndY > ws.EndY;
                            NewTopMull = NewTopMull || VMullTypeSplitsHMullType(ws.LeftMull.MullType, lowerMull.MullType);
                        }
                        if (NewTopMull)
                        {
                            // The new mull is a clone of lowerMull, or of the set's first existing
                            // top mull, which is removed from hmulls so it is replaced rather than
                            // duplicated. The source's MullID is assigned only when no remaining
                            // hmull already has it.
                            if (ws.TopMulls.Count == 0)
                            {
                                upperMull = (Mull)lowerMull.Clone();
                                if (!MullIDAlreadyInUse(lowerMull.MullID))
                                    upperMull.MullID = lowerMull.MullID;
                            }
                            else
                            {
                                Mull firstTopMull = ws.TopMulls[0];
                                upperMull = (Mull)firstTopMull.Clone();
                                this.hmulls.Remove(firstTopMull);
                                if (!MullIDAlreadyInUse(firstTopMull.MullID))
                                    upperMull.MullID = firstTopMull.MullID;
                            }

                            // Width starts at zero and grows as the windows are walked; StartY +
                            // Height is the set's top edge.
                            upperMull.Width = 0;
                            upperMull.StartX = ws.StartX;
                            upperMull.StartY = ws.StartY + ws.Height;

                            this.hmulls.Add(upperMull);
                        }

                        // Only windows in the top row of the set touch the mull; with NumberHigh
                        // below 2, every window qualifies.
                        int WindowRow = ws.NumberHigh - 1;
                        foreach (AWindow w in ws.Windows)
                        {
                            if (ws.NumberHigh < 2 || w.GridPositions.HasRow(WindowRow))
                            {
                                // A window whose own left mull splits the lower mull type starts a
                                // fresh mull exactly as wide as the window, cloned from the
                                // window's existing top mull if it has one.
                                if (w.LeftMull != null && VMullTypeSplitsHMullType(w.LeftMull.MullType, lowerMull.MullType))
                                {
                                    // Start a new horiz mull from startX to EndX
                                    if (w.TopMull == null)
                                        upperMull = (Mull)lowerMull.Clone();
                                    else
                                    {
                                        upperMull = (Mull)w.TopMull.Clone();
                                        this.hmulls.Remove(w.TopMull);
                                        if (!MullIDAlreadyInUse(w.TopMull.MullID))
                                            upperMull.MullID = w.TopMull.MullID;
                                    }

                                    upperMull.Width = w.Width;
                                    upperMull.StartX = w.StartX;
                                    upperMull.StartY = ws.StartY + ws.Height;

                                    // Inserting at index 0 makes the new mull the window's first
                                    // top mull, and SetBottomMull does the same on the window
                                    // above.
                                    w.TopMulls.Insert(0, upperMull);

                                    SetBottomMull(ws, w, upperMull);

                                    this.hmulls.Add(upperMull);
                                }
                                else // Makes sure there are no gaps
                                {
                                    // Otherwise the current mull is stretched to this window's
                                    // right edge, so adjacent windows share one mull with no gap.
                                    // Example: an upperMull starting at x=0 and a window ending at
                                    // 36 give a width of 36. upperMull is set here because the
                                    // first set of each row always creates one.
                                    upperMull.Width = w.EndX - upperMull.StartX;
                                    w.TopMulls.Insert(0, upperMull);

                                    SetBottomMull(ws, w, upperMull);
                                }
                            }
                        }

                        LeftWS = ws;
                        // Moves to the set whose first column follows this one's last column in
                        // the same top row; the walk ends when there is none.
                        ws = GetRightWindowsetForTopMull(ws);

                    } while (ws != null);
                }
            }

            // Cleanup and the reference reset run whenever the guards above pass, whether or not
            // mulls were rebuilt.
            RemoveRogueMulls();

            ResetMullToWindowReferences();
        }

        /// <summary>
        /// Finds the set sharing LeftWS's highest row whose first column directly follows LeftWS's
        /// last column. Example: a LeftWS spanning columns 0 to 1 with top row 2 matches a set
        /// whose first column is 2 and top row is 2. The first match in windowSets order wins; no
        /// match gives null.
        /// </summary>
        private AWindowset GetRightWindowsetForTopMull(AWindowset LeftWS)
        {
            int maxRow = LeftWS.GridPositions.GetMaxRow();
            int columnPlus1 = LeftWS.GridPositions.GetMaxColumn() + 1;
            foreach (AWindowset RightWS in this.windowSets)
            {
                if (RightWS.GridPositions.GetMaxRow() == maxRow && RightWS.GridPositions.GetFirstColumn() == columnPlus1)
                    return RightWS;
            }

            return null;
        }
        /// <summary>
        /// Mirror of GetRightWindowsetForTopMull, except that only sets already holding top mulls
        /// qualify, so ModifyHMulls treats a left neighbour without top mulls as absent.
        /// </summary>
        private AWindowset GetLeftWindowsetForTopMull(AWindowset RightWS)
        {
            int maxRow = RightWS.GridPositions.GetMaxRow();
            int firstColumn = RightWS.GridPositions.GetFirstColumn();
            foreach (AWindowset LeftWS in this.windowSets)
            {
                if (LeftWS.TopMulls.Count > 0 && LeftWS.GridPositions.GetMaxRow() == maxRow && LeftWS.GridPositions.GetMaxColumn() == firstColumn - 1)
                    return LeftWS;
            }

            return null;
        }

        // This could occur when the system is modifying hmulls from VMull splits
        private bool NoWindowObjectHasReference(Mull m)
        {
            // Becomes false as soon as a window set's left or right mull, or a window's top or
            // bottom mull, equals m; true means nothing refers to it. The inner break leaves only
            // the window loop, but the result is already false and stays so.
            bool HasRef = true;
            foreach (AWindowset w in WindowSets)
            {
                if (m.Equals(w.LeftMull) || m.Equals(w.RightMull))
                {
                    HasRef = false;
                    break;
                }

                foreach (AWindow window in w.Windows)
                {
                    if (m.Equals(window.TopMull) || m.Equals(window.BottomMull))
                    {
                        HasRef = false;
                        break;
                    }
                }
            }

            return HasRef;
        }

        /// <summary>
        /// Returns true if window contains a reference to a Right WindowSet
        /// </summary>
        public sealed override bool HasRightWindowSet(AWindowset aw)
        {
	        // if there is a right mull they have a right window set
            bool YesNo = false;
            if (aw.RightMull != null)
            {
                YesNo = true;
            }

	        return YesNo;
        }

        /// <summary>
        /// Returns true if window contains a reference to a Left WindowSet
        /// </summary>
        public sealed override bool HasLeftWindowSet(AWindowset aw)
        {
	        // if there is a left mull they have a left window set
	        bool YesNo = false;
	        if(aw.LeftMull != null)
	        {
		        YesNo = true;
	        }
	        return YesNo;
        }

        /// <summary>
        /// returns true if this Window Set has an upper Window Set
        /// </summary>
        public sealed override bool HasUpperWindowset(AWindowset aw)
        {
	        bool YesNo = false;
	        // Any other set whose StartY is at or past aw's EndY, within a five-decimal tolerance,
	        // and that overlaps aw horizontally counts, whether or not it touches aw.
	        foreach(AWindowset other in this.windowSets)
	        {
				// is the other points outside of the windowset and overlaps in x
		        if (!aw.Equals(other) && (GeneralMath.GreaterThanOrEqualWithinFiveDecimals(other.StartY,aw.EndY)) && aw.OverlapsX(other.StartX,other.EndX))
		        {
			        YesNo = true;
			        break;
		        }
	        }
	        return YesNo;
        }

        /// <summary>
        /// Linear search of hmulls by MullID, used before assigning a cloned mull the ID of its
        /// source.
        /// </summary>
        private bool MullIDAlreadyInUse(Guid MullID)
        {
            bool AlreadyInUse = false;
            foreach (Mull m in this.hmulls)
            {
                if (MullID == m.MullID)
                {
                    AlreadyInUse = true;
                    break;
                }
            }

            return AlreadyInUse;
        }

        /// <summary>
        /// Predicts how many horizontal mulls the ModifyHMulls walk produces: one per new run, plus
        /// one per window whose left mull splits the row's top mull type. Example: a row of two
        /// sets with equal EndY, where the second's left mull is LeftMull under an AlignedWith top
        /// mull and no window splits, counts 2.
        /// </summary>
        private int ModifyHMullsCount(List<AWindowset> lLowerLeftWindowsets)
        {
            int ExpectedAPP = 0;
            foreach (AWindowset LowerLeftWindowset in lLowerLeftWindowsets)
            {
                // AlignedWith is assumed when the row start has no top mulls.
                MullTypes topMullType = MullTypes.AlignedWith;
                if (LowerLeftWindowset.TopMulls.Count != 0)
                    topMullType = LowerLeftWindowset.TopMulls[0].MullType;

                AWindowset ws = LowerLeftWindowset;
                AWindowset LeftWS = null;
                do
                {
                    bool NewTopMull = LeftWS == null || LeftWS.EndY != ws.EndY;
                    // A set with the same EndY as its left neighbour and no left mull continues
                    // the current run without being counted.
                    if (!NewTopMull && ws.LeftMull != null)
                    {
                        NewTopMull = ws.LeftMull.EndY > ws.EndY;
                        NewTopMull = NewTopMull || VMullTypeSplitsHMullType(ws.LeftMull.MullType, topMullType);
                    }

                    if (NewTopMull)
                        ExpectedAPP++;

                    int WindowRow = ws.NumberHigh - 1;
                    foreach (AWindow w in ws.Windows)
                    {
                        if (ws.NumberHigh < 2 || w.GridPositions.HasRow(WindowRow))
                        {
                            if (w.LeftMull != null && VMullTypeSplitsHMullType(w.LeftMull.MullType, topMullType))
                            {
                                // After a split, the type of that window's existing top mull
                                // becomes the type that later windows are checked against.
                                if (w.TopMull != null)
                                    topMullType = w.TopMull.MullType;
                                ExpectedAPP++;
                            }
                        }
                    }

                    LeftWS = ws;
                    ws = GetRightWindowsetForTopMull(ws);
                } while (ws != null);
            }

            return ExpectedAPP;
        }

        /// <summary>
        /// Decides whether a vertical mull type breaks a horizontal one. Equal types never split,
        /// and a CornerMull horizontal is never split. LeftMull is split only by CornerMull,
        /// AlignedWith by LeftMull or CornerMull, and RightMull by any other type; all other
        /// horizontal types are never split. Example: RightMull against AlignedWith gives false.
        /// </summary>
        private bool VMullTypeSplitsHMullType(MullTypes VMullType, MullTypes HMullType)
        {
            if (VMullType == HMullType)
                return false;

            switch (HMullType)
            {
                case MullTypes.CornerMull:
                    return false;
                case MullTypes.LeftMull:
                    return VMullType == MullTypes.CornerMull;
                case MullTypes.AlignedWith:
                    return VMullType == MullTypes.LeftMull || VMullType == MullTypes.CornerMull;
                case MullTypes.RightMull:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Gets the total number of hmulls under a window set recursively
        /// </summary>
        public sealed override int GetRightWindowSetHMullCount(AWindowset aw)
        {
	        // Walks rightwards through GetNextWindowSet and collects distinct TopMull objects, so
	        // a mull shared by neighbouring windows is counted once.
	        ArrayList alHMulls = new ArrayList();
	        AWindowset ws = aw;
	        while(ws != null)
	        {
                foreach (AWindow w in ws.Windows)
		        {
                    if (w.TopMull != null && !alHMulls.Contains(w.TopMull))
				        alHMulls.Add(w.TopMull);
		        }
		        ws = GetNextWindowSet(ws);
	        }

	        return alHMulls.Count;
        }

        /// <summary>
        /// Gets the total number of vmulls under a window set recursively
        /// </summary>
        public sealed override int GetRightWindowSetMullCount(AWindowset aw, ArrayList alTypes)
        {
            // An element that cannot be unboxed to MullTypes throws InvalidCastException in the
            // foreach conversion.
            List<MullTypes> lTypes = new List<MullTypes>(alTypes.Count);
            foreach (MullTypes t in alTypes)
                lTypes.Add(t);

            return GetRightWindowSetMullCount(aw, lTypes);
        }
        public sealed override int GetRightWindowSetMullCount(AWindowset aw, List<MullTypes> alTypes)
        {
	        // Counts the right mulls whose type is in alTypes along the GetNextWindowSet chain
	        // starting at aw; sets without a right mull add nothing.
	        int iAPP=0;
	        AWindowset ws = aw;
	        while(ws != null)
	        {
		        Mull m = ws.RightMull;
		        if (m !=null)
		        {
			        if(alTypes.Contains(m.MullType))
			        {
				        iAPP++;
			        }
		        }

		        ws = GetNextWindowSet(ws);
	        }

	        return iAPP;
        }

        /// <summary>
        /// Gets the next window set only if it is directly next to the current window set
        /// </summary>
        public sealed override AWindowset GetNextWindowSet(AWindowset aw)
        {
	        // Returns the first set in WindowSets order that contains aw's first row and any
	        // column at or beyond aw's last column plus one; when several qualify, collection
	        // order decides which one is returned.
	        AWindowset wsNext = null;
	        int firstRow = aw.GridPositions.GetFirstRow();
	        int ColumnPlus1 = aw.GridPositions.GetMaxColumn() + 1;
	        foreach (AWindowset ws in this.WindowSets)
	        {
		        if(!ws.Equals(aw) && ws.GridPositions.HasRow(firstRow) && ws.GridPositions.HasColumnEqualOrGreater(ColumnPlus1) )
		        {
			        wsNext = ws;
			        break;
		        }
	        }

	        return wsNext;
        }

        private AWindowset GetAboveWindowSet(AWindowset aw)
        {
            // Returns the first set that holds aw's last column in the row just above aw's highest
            // row, or null.
            AWindowset wsNext = null;
            int MaxRowPlus1 = aw.GridPositions.GetMaxRow() + 1;
            int Column = aw.GridPositions.GetMaxColumn();
            foreach (AWindowset ws in this.WindowSets)
            {
                if (!ws.Equals(aw) && ws.GridPositions.HasColumn(Column) && ws.GridPositions.HasRow(MaxRowPlus1) )
                {
                    wsNext = ws;
                    break;
                }
            }

            return wsNext;
        }

        /// <summary>
        /// Gets the hmull count on a windowset
        /// </summary>
        public sealed override int HorizontalMullsCount()
        {
	        // Only entries with Horizontal orientation are counted, so the result can be lower
	        // than hmulls.Count.
	        int count = 0;

	        foreach(Mull m in this.hmulls)
	        {
		        if (m.MullOrientation == MullOrientations.Horizontal)
		        {
			        count++;
		        }
	        }
	        return count;
        }

        private void SetBottomMull(AWindowset aw, AWindow w, Mull m)
        {
            // Registers m as a bottom mull, inserted first, on the window or windows above w. With
            // custom mull units, every overlapping window in the sets from GetTopWindowsetsCustom
            // gets it. Otherwise only the single window GetTopWindow picks gets it, and nothing
            // happens when none is found.
            if (HasCustomMullUnits())
            {
                foreach (AWindow TopWindow in GetTopWindows(aw, w, m))
                    TopWindow.BottomMulls.Insert(0, m);
            }
            else
            {
                AWindow TopWindow = GetTopWindow(GetTopWindowset(aw), w);

                if (TopWindow != null)
                    TopWindow.BottomMulls.Insert(0, m);
            }
        }

        private void SetBottomMullCustom(AWindowset aw, AWindow w, Mull m, List<AWindow> AddedWindows)
        {
            // AddedWindows is shared across calls: the first time a window is seen, its bottom
            // mulls are reset to m; later calls only append m if it is missing.
            foreach (AWindow TopWindow in GetTopWindows(aw, w, m))
            {
                if (TopWindow != null)
                {
                    if (!AddedWindows.Contains(TopWindow))
                    {
                        TopWindow.BottomMulls.Clear();
                        TopWindow.BottomMull = m; // Should force the BottomMulls to include the primary mull.
                        AddedWindows.Add(TopWindow);
                    }
                    else if (!TopWindow.BottomMulls.Contains(m))
                        TopWindow.BottomMulls.Add(m);
                }
            }
        }

        private ArrayList GetTopWindows(AWindowset aw, AWindow w, Mull m)
        {
            // Collects every window of the upper sets that overlaps w horizontally.
            ArrayList alTopWindows = new ArrayList();

            foreach (AWindowset TopWindowset in GetTopWindowsetsCustom(aw))
            {
                foreach (AWindow TopWindow in TopWindowset.Windows)
                {
                    if (TopWindow.OverlapsX(w.StartX, w.EndX))
                        alTopWindows.Add(TopWindow);
                }
            }

            return alTopWindows;
        }

        public sealed override AWindow GetTopWindow(AWindowset TopWindowset, AWindow w)
        {
            // Rounds edges to four decimals and returns the first window of TopWindowset that
            // either covers w completely, or starts at or before w and ends inside it past w's
            // start. Example: a w from 10 to 30 matches a window from 0 to 40 or from 5 to 20, but
            // not one from 15 to 40. A null TopWindowset or no match gives null.
            AWindow TopWindow = null;
	        if(TopWindowset != null)
	        {
                double LeftStartX = Math.Round(w.StartX, 4);
                double LeftEndX = Math.Round(w.StartX + w.Width, 4);

		        foreach(AWindow twindow in TopWindowset.Windows)
                {
                    double RightStartX = Math.Round(twindow.StartX, 4);
                    double RightEndX = Math.Round(twindow.StartX + twindow.Width, 4);

                    if ((RightStartX <= LeftStartX && RightEndX >= LeftEndX) || (RightStartX <= LeftStartX && RightEndX <= LeftEndX && LeftStartX < RightEndX))
			        {
                        TopWindow = twindow;
				        break;
			        }
		        }
	        }
	        return TopWindow;
        }
    }
}
