using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Windows.Media;
using System.Xml;

using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.PKError;

namespace WeltaRia
{
    public partial class WindowGroup : AWindowGroup
    {
        public sealed override AGrilleEngine GrilleEngine
        {
            get
            {
                return grilleengine;
            }
            set
            {
                grilleengine = value;
            }
        }


        public sealed override WindowSetList WindowSets
        {
            get
            {
                return windowSets;
            }
            set
            {
                windowSets = value;
            }

        }

        /// <summary>
        /// BoneCode Discount list
        /// </summary>
        public sealed override clsNamefValueList AvailableDiscounts
        {
            get
            {
                return m_alDiscounts;
            }
            set
            {
                m_alDiscounts = value;

                try
                {
                    // The cast fails when the value is not a DiscountInfoList. The exception is
                    // swallowed, so m_AvailableDiscounts keeps its previous value while
                    // m_alDiscounts holds the new list.
                    m_AvailableDiscounts = (DiscountInfoList)value;
                }
                catch { }
            }
        }


        public sealed override DiscountInfoList AvailableDiscountInfos
        {
            get
            {
                return m_AvailableDiscounts;
            }
            set
            {
                // Both backing fields are set together so that AvailableDiscounts and
                // AvailableDiscountInfos return the same list after this setter runs.
                m_AvailableDiscounts = value;
                m_alDiscounts = value;
            }
        }

        public override PromotionList AvailablePromotions
        {
            get { return m_AvailablePromotions; }
            set { m_AvailablePromotions = value; }
        }

        public override WarrantyList WarrantiesAvailable
        {
            get { return m_lWarrantiesAvailable; }
            set { m_lWarrantiesAvailable = value; }
        }


        public sealed override int BaseNumber
        {
            get
            {
                return basenumber;
            }
            set
            {
                basenumber = value;
            }
        }


        public sealed override MIREVELCommon GetCommonObject()
        {
            // The data-access layer supplies the common object, but any pending ID from
            // alAdditionalLinesIDs replaces its ID. That ID is taken from the front and removed,
            // so each pending ID is handed out at most once. When the list is empty the object
            // keeps the ID it came with.
            MIREVELCommon oavsac = (MIREVELCommon)odataaccess.GetCommonObject();


            if (alAdditionalLinesIDs.Count > 0)
            {
                // The cast assumes the list holds only Guid values.
                oavsac.ID = (Guid)alAdditionalLinesIDs[0];
                alAdditionalLinesIDs.Remove(oavsac.ID);

            }

            return oavsac;
        }


        public sealed override MullList mulls
        {
            get
            {
                return hmulls;
            }
            set
            {
                hmulls = value;
            }
        }


        public sealed override float RotationAngle
        {
            get
            {
                return m_fRotationAngle;
            }
            set
            {
                m_fRotationAngle = value;
            }
        }

        public override ArrayList SpecialOrderDrawing
        {
            get
            {
                return m_oSpecialOrderDrawing;
            }
            set
            {
                m_oSpecialOrderDrawing = value;
            }
        }

        public override bool HaveSpecialOrderDrawing
        {
            get
            {
                return m_bHaveSpecialOrderDrawing;
            }
            set
            {
                m_bHaveSpecialOrderDrawing = value;
            }
        }

        /// <summary>
        /// Gets the Special Order PC for the passed Drawing Section
        /// </summary>
        /// <param name="ds"></param>
        /// <returns></returns>
        public sealed override ArrayList GetSpecialOrderDrawing(DrawingSection ds)
        {
            // Get the default drawing
            if (ds == null || ds.DrawMeNumber == 0) { return m_oSpecialOrderDrawing; }

            ArrayList oPCs;
            // An unknown section returns null. It does not fall back to the default drawing.
            if (m_lSpecialOrderDrawings == null || !m_lSpecialOrderDrawings.TryGetValue(ds.DrawMeNumber, out oPCs))
            {
                oPCs = null;
            }

            return oPCs;
        }


        /// <summary>
        /// Sets the special order drawing
        /// </summary>
        /// <param name="ds"></param>
        /// <param name="oPCS"></param>
        public sealed override void SetSpecialOrderDrawing(DrawingSection ds, ArrayList oPCS)
        {
            // Get the default drawing
            if (ds == null || ds.DrawMeNumber == 0)
            {
                m_oSpecialOrderDrawing = oPCS;
                m_bHaveSpecialOrderDrawing = true;
                return;
            }

            if (m_lSpecialOrderDrawings == null)
            {
                // The dictionary is created lazily on the first non-default section, so it can
                // still be null when read.
                m_lSpecialOrderDrawings = new Dictionary<int, ArrayList>(4);
                m_lSpecialOrderDrawings.Add(ds.DrawMeNumber, oPCS);

                return;
            }

            if (m_lSpecialOrderDrawings.ContainsKey(ds.DrawMeNumber))
            {
                m_lSpecialOrderDrawings[ds.DrawMeNumber] = oPCS;
            }
            else
            {
                m_lSpecialOrderDrawings.Add(ds.DrawMeNumber, oPCS);
            }
        }

        /// <summary>
        /// Returns if we have a special order drawing for the passed drawing section
        /// </summary>
        /// <param name="ds"></param>
        /// <returns></returns>
        public sealed override bool HasSpecialOrderDrawing(DrawingSection ds)
        {
            // Get the default drawing
            if (ds == null || ds.DrawMeNumber == 0) { return m_bHaveSpecialOrderDrawing; }

            // Sections other than the default only count when an entry was stored for their
            // number. A stored null list still counts as present.
            return m_lSpecialOrderDrawings != null
                && m_lSpecialOrderDrawings.ContainsKey(ds.DrawMeNumber);
        }

        /// <summary>
        /// Returns true if there are no window sets or any window set cannot be drawn
        /// </summary>
        /// <returns></returns>
        public override bool UnableToDrawMe()
        {
            // A unit with no window sets counts as undrawable, so draw and container calls produce
            // nothing.
            if (windowSets.Count == 0)
            {
                return true;
            }

            foreach (AWindowset oWS in windowSets)
            {
                if (oWS.UnableToDrawMe())
                {
                    return true;
                }
            }

            return false;
        }

        public sealed override void DrawMe()
        {
            DrawMePrivate(null, DrawType.Default);
        }

        public sealed override void DrawMe(int DrawSection)
        {
            DrawMePrivate(DrawSection, DrawType.DrawingSectionNumber);
        }

        public sealed override void DrawMe(DrawingSection ds)
        {
            DrawMePrivate(ds, DrawType.DrawingSectionObject);
        }

        /// <summary>
        /// Draws the window sets, mulls and mull window groups
        /// using the passed drawing section number or drawing section object
        /// </summary>
        /// <param name="DrawParameter">Drawing section number, drawing section object or null</param>
        /// <param name="DrawingParameterType">How to interpret the draw parameter</param>
        private void DrawMePrivate(object DrawParameter, DrawType DrawingParameterType)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup DrawMePrivate");

            // Start Ys are recalculated before any set is drawn, because the sets' positions
            // depend on them.
            if (DrawMeUpdatesStartYs)
            {
                CalculateStartYs();
            }

            // Rotation is applied to mull window groups even when the unit turns out to be
            // undrawable below.
            foreach (AMullWindowGroup mwg in mullWindowGroups)
            {
                SetRotationAngle(mwg);
            }

            int iDrawSection = -1;
            DrawingSection oDrawingSection = null;
            if (DrawingParameterType == DrawType.DrawingSectionNumber)
            {
                iDrawSection = Convert.ToInt32(DrawParameter);
            }
            else if (DrawingParameterType == DrawType.DrawingSectionObject)
            {
                oDrawingSection = (DrawingSection)DrawParameter;
            }

            // Order matters: window sets first, then mulls, then mull window groups, each drawn
            // with the same kind of draw parameter.
            if (UnableToDrawMe() == false)
            {
                foreach (AWindowset ws in windowSets)
                {
                    if (DrawingParameterType == DrawType.Default)
                    {
                        ws.DrawMe();
                    }
                    else if (DrawingParameterType == DrawType.DrawingSectionNumber)
                    {
                        ws.DrawMe(iDrawSection);
                    }
                    else
                    {
                        ws.DrawMe(oDrawingSection);
                    }
                }

                foreach (Mull m in mulls)
                {
                    if (DrawingParameterType == DrawType.Default)
                    {
                        libraryobject.DrawMull(m, this, null);
                    }
                    else if (DrawingParameterType == DrawType.DrawingSectionNumber)
                    {
                        libraryobject.DrawMull(m, this, null, iDrawSection);
                    }
                    else
                    {
                        libraryobject.DrawMull(m, this, null, oDrawingSection);
                    }
                }

                foreach (AMullWindowGroup mwg in mullWindowGroups)
                {
                    SetRotationAngleAndDraw(mwg, DrawParameter, DrawingParameterType);
                }
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        #region Description

        /// <summary>
        /// Get/Set the Flexi unit description
        /// </summary>
        public sealed override string Description { get => m_sDescription; set => m_sDescription = value; }

        #endregion

        #region ProductCode

        /// <summary>
        /// Get/Set the Product Code at the window group level
        /// One such example is the Flush Fit window group has a unique product code
        /// </summary>
        public sealed override string ProductCode { get => m_sProductCode; set => m_sProductCode = value; }

        #endregion


        /// <summary>
        /// returns the count of glass
        /// </summary>
        /// <returns></returns>
        public override int GlassCount()
        {
            int iGlassCount = 0;

            foreach (AWindowset oWS in windowSets)
            {
                foreach (AWindow oW in oWS.Windows)
                {
                    // Counts glass across every window of every set, including windows with no
                    // glass.
                    iGlassCount += oW.glass.Count;
                }
            }

            return iGlassCount;
        }

        public override int WindowCount()
        {
            int iWindowCount = 0;

            foreach (AWindowset oWS in windowSets)
            {
                iWindowCount += oWS.Windows.Count;
            }

            return iWindowCount;
        }

        /// <summary>
        /// This public method gets all of the windowgroup elements
        /// that represent the prime containers.
        /// An example would be the unique CMR prime
        /// Can also be overridden by child windowgroups
        /// </summary>
        /// <returns></returns>
        public sealed override ArrayList GetPrimeContainers(DrawingSection ds)
        {
            ArrayList containers = new ArrayList();
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GetPrimeContainers");

            // Containers are read straight after drawing for the same section, so they reflect
            // that section's geometry.
            DrawMe(ds);
            containers = GetPrimeContainersAfterDraw(ds);

            WindowClassLibTraceHelper.EndDebugTrace(this);
            return containers;
        }

        /// <summary>
        /// This public method gets all of the windowgroup elements
        /// that represent the prime containers.
        /// An example would be the unique CMR prime
        /// Can also be overridden by child windowgroups
        /// </summary>
        /// <returns></returns>
        public sealed override ArrayList GetPrimeContainers(bool DoDraw)
        {
            ArrayList containers = new ArrayList();
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GetPrimeContainers");

            if (DoDraw)
            {
                DrawMe();
            }

            containers = GetPrimeContainersAfterDraw(null);

            WindowClassLibTraceHelper.EndDebugTrace(this);
            return containers;
        }

        /// <summary>
        /// This public method gets all of the windowgroup elements
        /// that represent the prime containers.
        /// An example would be the unique CMR prime
        /// Can also be overridden by child windowgroups
        /// 
        /// Calls an overloaded DrawMe() method
        /// </summary>
        /// <returns></returns>
        public sealed override ArrayList GetPrimeContainers()
        {
            return GetPrimeContainers(true);
        }

        /// <summary>
        /// This public method gets all of the windowgroup elements
        /// that represent the prime containers.
        /// An example would be the unique CMR prime
        /// Can also be overridden by child windowgroups
        /// 
        /// Calls an overloaded DrawMe() method
        /// </summary>
        /// <returns></returns>
        public sealed override ArrayList GetPrimeContainers(int DrawSection)
        {
            ArrayList containers = new ArrayList();
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GetPrimeContainers");

            DrawingSection ds = null;
            // When no drawing section matches the number, the unit is drawn by number, and
            // containers are then gathered with a null section.
            DrawingSectionList dsl = GetAvailableDrawings();
            if (dsl != null)
            {
                ds = dsl.FindByDrawMeNumber(DrawSection);
            }

            if (ds == null)
            {
                DrawMe(DrawSection);
            }
            else
            {
                DrawMe(ds);
            }

            containers = GetPrimeContainersAfterDraw(ds);

            WindowClassLibTraceHelper.EndDebugTrace(this);
            return containers;
        }

        /// <summary>
        /// This is called after the window group has been drawn.
        /// Gathers the prime containers required by the specified
        /// drawing class instance passed. Can be null in which case
        /// all prime containers are returned.
        /// </summary>
        /// <param name="ds">The specified drawing class instance</param>
        /// <returns>List of prime containers for use in DLL drawing calls</returns>
        /// <remarks>
        /// Containers are added to the list on a per-instance basis
        /// </remarks>
        private ArrayList GetPrimeContainersAfterDraw(DrawingSection ds)
        {
            ArrayList containers = new ArrayList();
            if (UnableToDrawMe() == false)
            {
                ArrayList els;
                foreach (AWindowset ws in windowSets)
                {
                    els = ws.GetPrimeContainers(ds);

                    // Save the rotation angle
                    for (int i = 0; i < els.Count; i++)
                    {
                        PrimeContainer pc = (PrimeContainer)els[i];
                        // Every container takes the unit's rotation angle, overwriting whatever
                        // the window set set.
                        pc.RotationAngle = RotationAngle;

                        //!! we do not use custom pc's for windows, only the whole window set
                        // Never add if already there
                        if ((containers.Contains(pc) == false))
                        {
                            containers.Add(pc);
                        }
                    }
                }

                foreach (AWindow su in SubUnits)
                {
                    els = su.GetPrimeContainers(ds);

                    // Save the rotation angle
                    for (int i = 0; i < els.Count; i++)
                    {
                        PrimeContainer pc = (PrimeContainer)els[i];
                        pc.RotationAngle = RotationAngle;
                    }

                    containers.AddRange(els);
                }

                PrimeContainer oPC;
                foreach (Mull m in mulls)
                {
                    oPC = m.GetPC(ds);
                    // Mull containers with no primes and no layers are left out so empty
                    // containers are not drawn.
                    if (oPC.oPrimes.Count > 0 || oPC.oLayers.Count > 0)
                    {
                        oPC.RotationAngle = RotationAngle;
                        if ((containers.Contains(oPC) == false))
                        {
                            containers.Add(oPC);
                        }
                    }
                }

                // mullwindowgroup may be null here, unlike mullWindowGroups used when drawing.
                if (mullwindowgroup != null)
                {
                    foreach (AMullWindowGroup mwg in mullwindowgroup)
                    {
                        oPC = mwg.CommonDLL.GetPC(ds);
                        if (oPC.oPrimes.Count > 0 || oPC.oLayers.Count > 0)
                        {
                            oPC.RotationAngle = RotationAngle;
                            containers.Add(oPC);
                        }

                        oPC = mwg.WrappingDLL.GetPC(ds);
                        if (oPC.oPrimes.Count > 0 || oPC.oLayers.Count > 0)
                        {
                            oPC.RotationAngle = RotationAngle;
                            containers.Add(oPC);
                        }
                    }
                }
            }

            return containers;
        }

        /// <summary>
        /// This public method should load all like windowgroups
        /// for Grilles after all pricing has been done and the PC has been found.
        /// If InstantPC isn't used or the PC isn't found, then then GetPC method should throw the error
        /// </summary>
        public override void LoadGrillesTruncations(bool bClearHistory)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup LoadGrillesTruncations");

            for (int i = 0; i < WindowSets.Count; i++)
            {
                AWindowset oWindowset = WindowSets[i];
                if (oWindowset != null)
                {
                    for (int j = 0; j < oWindowset.Windows.Count; j++)
                    {
                        AWindow oWindow = oWindowset.Windows[j];

                        if (oWindow != null)
                        {
                            oWindow.LoadGrillesTruncations(bClearHistory);
                        }
                    }
                }
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// This public method gets all of the windowgroup elements
        /// that represent the Grilles prime containers.
        /// An example would be the unique CMR prime.
        /// Must not be overridden by child windowgroups.
        /// </summary>
        /// <returns></returns>
        public sealed override ArrayList GetGrillesPrimeContainers()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GetGrillesPrimeContainers");
            ArrayList oPCs = new ArrayList();
            ArrayList els;
            PrimeContainer oPC;
            foreach (AWindowset alWS in windowSets)
            {
                els = alWS.GetGrillesPrimeContainers();

                // Save the rotation angle
                for (int i = 0; i < els.Count; i++)
                {
                    oPC = (PrimeContainer)els[i];
                    oPC.RotationAngle = RotationAngle;
                }

                oPCs.AddRange(els);
            }

            foreach (Mull oMull in mulls)
            {
                // Only mulls whose container has primes are included. A mull holding layers only
                // is skipped here, unlike the mating mull containers below.
                if (oMull.oPC.oPrimes.Count > 0)
                {
                    oPC = oMull.oPC;
                    oPC.RotationAngle = RotationAngle;
                    oPCs.Add(oPC);
                }
            }

            if (mullwindowgroup != null)
            {
                foreach (AMullWindowGroup oMatingMull in mullwindowgroup)
                {
                    if (oMatingMull.CommonDLL.oPC.oPrimes.Count > 0 ||

                    oMatingMull.CommonDLL.oPC.oLayers.Count > 0)
                    {

                        oPC = oMatingMull.CommonDLL.oPC;
                        oPC.RotationAngle = RotationAngle;
                        oPCs.Add(oPC);
                    }

                    if (oMatingMull.WrappingDLL.oPC.oPrimes.Count > 0
                    || oMatingMull.WrappingDLL.oPC.oLayers.Count > 0)
                    {

                        oPC = oMatingMull.WrappingDLL.oPC;
                        oPC.RotationAngle = RotationAngle;
                        oPCs.Add(oPC);
                    }

                }
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
            return oPCs;
        }


        public sealed override void FacingChanged(Guid WindowSetID)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup FacingChanged");
            bool bSwapFlankers = true;
            // Under the ONCE_PER_UNIT_DURING_DRAW start-Y version, flankers are never swapped,
            // whatever the config says. Otherwise the config decides, and with no config the
            // default stays true.
            if (CalculateStartYsVersion == CalculateStartYsVersions.StartYsDoneWithDrawMeCalls)
            {
                bSwapFlankers = false;
            }
            else if (m_oParadigmPlusAppConfig != null)
            {
                bSwapFlankers = m_oParadigmPlusAppConfig.SwapFlankersOnFacingChange;
            }

            // Needs at least two window sets, swapping enabled, and a first set that is not custom
            // mulled. Otherwise the facing change is ignored here.
            if ((WindowSets.Count > 1) && (bSwapFlankers == true) && (WindowSets[0].CustomMulling == false))
            {
                int i = 0;
                foreach (AWindowset ws in WindowSets)
                {
                    if (ws.ID == WindowSetID)
                    {
                        if (ws.StackingType == StackingTypes.Stacked)
                        {
                            // A stacked set at index 0 has no set beneath it in the list, so
                            // nothing is copied and no end-unit swap is made.
                            if (i > 0)
                            {
                                // The stacked set copies dimensions from the set just before it in
                                // the list, but only when both are the same number wide.
                                AWindowset oWindowset = WindowSets[i - 1];
                                if (oWindowset.NumberWide == ws.NumberWide)
                                {
                                    // The enumerator walks the changed set's windows in step with
                                    // the previous set's windows, pairing them by position. Equal
                                    // NumberWide is taken to mean both sets have at least as many
                                    // windows to pair.
                                    IEnumerator it = ws.Windows.GetEnumerator();
                                    it.Reset();
                                    it.MoveNext();

                                    foreach (AWindow w in oWindowset.Windows)
                                    {
                                        foreach (Dimension d in ((AWindow)it.Current).Dimensions)
                                        {
                                            foreach (Dimension ND in w.Dimensions)
                                            {
                                                // Lookup dimensions can only take one of their
                                                // listed answers. The answer whose float value
                                                // matches the source's current answer is chosen, and
                                                // a source with no current answer never matches.
                                                if (ND.DisplayName == d.DisplayName && ND.MeasurementKind == MeasurementTypes.Lookup)
                                                {
                                                    bool foundit = false;
                                                    foreach (Answer a in d.Answers)
                                                    {
                                                        if (ND.CurrentAnswer != null && ND.CurrentAnswer.FloatValue == a.FloatValue)
                                                        {
                                                            d.SetCurrentAnswerAndAnsweredBy(a, AnsweredBy.Code);
                                                            d.Value = a.FloatValue;
                                                            foundit = true;
                                                            break;
                                                        }
                                                    }
                                                    // When no answer matches, the first answer with a
                                                    // negative float value is used instead. If there is
                                                    // none, the dimension is left as it was.
                                                    if (foundit == false)
                                                    {
                                                        foreach (Answer a in d.Answers)
                                                        {
                                                            if (a.FloatValue < 0)
                                                            {
                                                                d.SetCurrentAnswerAndAnsweredBy(a, AnsweredBy.Code);
                                                                d.Value = a.FloatValue;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }
                                                // Normal dimensions take the source value directly,
                                                // marked as answered by PCAStatic like the lookup
                                                // case.
                                                if (ND.DisplayName == d.DisplayName && ND.MeasurementKind == MeasurementTypes.Normal)
                                                {
                                                    d.SetValueAndAnsweredBy(ND.Value, AnsweredBy.Code);
                                                }
                                            }
                                        }
                                        it.MoveNext();
                                    }
                                }
                                else
                                {
                                    // Sets of different widths cannot be paired window by window,
                                    // so the end units are swapped instead.
                                    FacingChangedSwapEndUnits(WindowSetID);
                                }
                            }
                        }
                        else
                        {
                            FacingChangedSwapEndUnits(WindowSetID);
                        }
                        // Set IDs are taken as unique, so the loop stops at the first set whose ID
                        // matches.
                        break;
                    }
                    i++;
                }
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }


        /// <summary>
        /// This public method calculates the leadtime for the
        /// window group, which is based on all of the window sets
        /// that it contains.
        /// </summary>
        public override void CalculateLeadTime()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup CalculateLeadTime");
            // Starting at -1 means an empty window-set list leaves leadtime at -1. The LeadTime
            // getter then recalculates on every read. Each set's total includes the base lead
            // time. For example, a base of 5 with set lead times of 3 and 7 gives 12, the longest
            // total, not a sum.
            int longest = -1;

            foreach (AWindowset ws in windowSets)
            {
                ws.CalculateLeadTime();
                int total = odataaccess.GetBaseLeadTime() + ws.LeadTime;
                if (total > longest)
                {
                    longest = total;
                }
            }

            leadtime = longest;

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        public sealed override bool DrawEntireUnitDimensions
        {
            get
            {
                return m_bDrawEntireUnitDimensions;
            }
            set
            {
                m_bDrawEntireUnitDimensions = value;
            }
        }

        public sealed override int LeadTime
        {
            get
            {
                // A negative value means the lead time has not been worked out yet, so it is
                // calculated on first read.
                if (leadtime < 0)
                {
                    CalculateLeadTime();
                }
                return leadtime;
            }
            set
            {
                leadtime = value;
            }
        }

        /// <summary>
        /// public method to run MakeMe scripts to load BOM lines
        /// </summary>
        /// <remarks>
        /// This is a no-op, implementations should override this method if they want
        /// to be able to use AMullWindowGroup.GenerateBOM 
        /// </remarks>
        public override void CalculateBOM()
        {

        }

        /// <summary>
        /// Public method to run the multi-level BOM generation
        /// for the common openings and the posts
        /// because these BOMs are run only for unique windows
        /// due to their mull groupings we need to timesthem by
        /// the total quantity of the windows... 
        /// because not each one is accounted for individually---
        /// just the total of all ie. each of the 20 windows in an
        /// assembly does not account for its own posts but we collectively
        /// need to account for the posts of all 20
        /// </summary>
        public sealed override void GenerateBOM()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GenerateBOM");

            // When BOM generation is off, neither the window sets nor CalculateBOM run.
            if (m_bGenerateBOM)
            {
                foreach (AWindowset ws in windowSets)
                {
                    ws.GenerateBOM();
                }

                try
                {
                    CalculateBOM();
                }
                catch (Exception ex)
                {
                    // Errors from script-based BOM code go to the shared handler and are rethrown
                    // only when it does not handle them, so one failing script need not stop the
                    // caller.
                    bool handled = clsPKError.HandleError(ex);
                    if (!handled)
                    {
                        throw;
                    }
                }

            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Retrieves the PK version that was stored with the unit
        /// </summary>
        /// <param name="sXML"></param>
        /// <returns>-1 if wasn't stored</returns>
        public static int GetUnitPKVersion(string sXML)
        {
            int value = -1;
            if ((sXML != null) && (sXML.Length > 0))
            {
                XmlDocument doc = new XmlDocument();
                // With no resolver set, external entities and DTDs in the stored XML are not
                // fetched.
                doc.XmlResolver = null;
                doc.LoadXml(sXML);

                // The version is read only when the root has exactly two attributes, taking the
                // second. int.Parse throws if that value is not an integer.
                if (doc.DocumentElement.Attributes.Count == 2)
                {
                    value = int.Parse(doc.DocumentElement.Attributes[1].Value);
                }
            }
            return value;
        }

        #region BOM
        public static string GenerateBOMXmlMulti(ParadigmPlusAppConfig appConfig, ConfiguratorAppObject configAppObject, AWindowGroup oWG, bool useUXConfigurator)
        {
            MullWindowGroupList Nodes;
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, CommonLibrary.XmlSettingHelper.GetSettings());

            // The flag stays set while the whole multi-level BOM is built and is cleared only
            // after a normal return.
            oWG.RunningBOMGeneration = true;

            writer.WriteStartElement("MultiLevelBillOfMaterials");
            // Version 1 identifies this layout of the multi-level BOM XML for whoever reads it.
            writer.WriteAttributeString("Version", "1");

            // Check first fo regular BOM code runs
            // since some of the Multi-Level BOM Item MUst be calculated first
            if (oWG.CanGenerateBOM)
            {
                // Calculate prior to running script based BOM logic
                oWG.CalculateBOM();
            }

            // Generate the list of any ACM generated Lines 
            oWG.GenerateExtraLines();

            // Now we are firm with generating extra lines
            // get the MWG
            Nodes = oWG.GetMullWindowGroups(true);

            // Custom BOM and script based BOM calcs based on unit level transition, win, and mulls
            if (oWG.CanGenerateBOM)
            {
                // Pricing and BOM scripts run for every group and its children before any XML is
                // written, so the serialized BOMs hold their results.
                foreach (AMullWindowGroup mwg in Nodes)
                {
                    GenerateBOM(appConfig, configAppObject, mwg, useUXConfigurator);
                }
            }

            // What we are aiming for is a consistent multi level BOM for each line item
            // We take a MWG parent-child approack since it has:
            // 1) Dimensions 2) Windows 3) Common Lines 4) Muntins, 5) Mulls
            // I don't care if the lines map to a object in PK - I only care about them having a detailed BOM
            // PK does this for windows with the widow lines.. etc
            // This should work for a pure Multi Level BOM config
            writer.WriteStartElement("LineItemBOMs");

            // Loop the MWGs and generate the Mnulti-Level BOM
            // Remember windows in the XML BOM is 0 since at this point 
            // a generated line should not have it
            foreach (AMullWindowGroup oMWG in Nodes)
            {
                // The XML is written raw into the outer document and also kept on the group's
                // common object.
                string xml = GenerateMultiLevelBOMForLineItem(oMWG, false, false);
                writer.WriteRaw(xml);
                oMWG.CommonDLL.BOMXML = xml;

                // Loop and Write Child Multli Level BOM
                foreach (AMullWindowGroup oChildMWG in oMWG.Children)
                {
                    // ProcessChildrenBOM returns the child's own line followed by all its
                    // descendants. The child's BOMXML is then overwritten with that whole subtree
                    // string.
                    string xml2 = ProcessChildrenBOM(oChildMWG);
                    oChildMWG.CommonDLL.BOMXML = xml2;
                    writer.WriteRaw(xml2);
                }
            }

            // Write out top level line item BOM lines
            // This is places outside of a MWG and is represented as its own line
            foreach (MIREVELCommon oMirevelCommon in oWG.AdditionalLines)
            {
                // Top-level additional lines are marked ExtraLine=True so they can be told apart
                // from lines tied to a mull window group.
                string xml = GenerateMultiLevelBOMForLineItem(oMirevelCommon, true, false);
                oMirevelCommon.BOMXML = xml;
                writer.WriteRaw(xml);
            }

            // Process all Common Generated Lines
            // Quasi Transitions
            foreach (AMullWindowGroup oMWG in Nodes)
            {
                // Lines generated inside mull groups, such as posts, come after all group and
                // top-level lines and are marked as extra-line children.
                string xml = ProcessChildrenBOMForCommon(oMWG);
                writer.WriteRaw(xml);
            }

            // Write Closing LineItemBOM Tag
            writer.WriteEndElement();

            // Write Closing MultiLevelBillOfMaterials Tag
            writer.WriteEndElement();

            // Write the Serialization
            writer.Flush();
            writer.Close();

            oWG.RunningBOMGeneration = false;

            return sb.ToString();
        }

        public static string ProcessChildrenBOMForCommon(AMullWindowGroup oMWG)
        {
            StringBuilder sb = new StringBuilder();

            // Special logic for Post, where we get the BOMS from the common dlls of the child MWG
            // Remmeber, generated line item ID won't match
            // Win and Mull will be 0
            foreach (MIREVELCommon oBOM in oMWG.CommonDLL.AdditionalLines)
            {
                // These generated lines are flagged as extra-line children. Their IDs do not match
                // a mull window group, and they carry no windows or mulls of their own.
                string xml = GenerateMultiLevelBOMForLineItem(oBOM, false, true);
                sb.Append(xml);
                oBOM.BOMXML = xml;
            }

            // Recursion is depth-first, parent lines before child lines, across the whole
            // mull-group tree.
            foreach (AMullWindowGroup oChildMWG in oMWG.Children)
            {
                string xmlChild = ProcessChildrenBOMForCommon(oChildMWG);
                sb.Append(xmlChild);
            }

            return sb.ToString();
        }

        public static string ProcessChildrenBOM(AMullWindowGroup oMWG)
        {
            StringBuilder sb = new StringBuilder();
            string xml = GenerateMultiLevelBOMForLineItem(oMWG, false, false);
            sb.Append(xml);
            // This group's BOMXML holds only its own line. A parent call later replaces it with
            // the subtree string returned from here.
            oMWG.CommonDLL.BOMXML = xml;

            foreach (AMullWindowGroup oChildMWG in oMWG.Children)
            {
                string xmlChild = ProcessChildrenBOM(oChildMWG);
                sb.Append(xmlChild);
                // The child's BOMXML becomes its whole subtree, replacing the own-line value that
                // the nested call stored.
                oChildMWG.CommonDLL.BOMXML = xmlChild;
            }

            return sb.ToString();
        }

        public static string GenerateMultiLevelBOMForLineItem(MIREVELCommon common, bool IsPKGeneratedLine, bool IsPKGeneratedLineItemChild)
        {

            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, CommonLibrary.XmlSettingHelper.GetSettings());

            // Write the Opening LineItemBOM Tag
            writer.WriteStartElement("LineItemBOM");

            // Write the LineItemBOM Opening/Closing Tag Attributes
            writer.WriteAttributeString("Value", common.ID.ToString());
            // Multi is always True in this output and is written as .NET formats booleans, "True"
            // or "False".
            writer.WriteAttributeString("Multi", true.ToString());
            writer.WriteAttributeString("ExtraLine", IsPKGeneratedLine.ToString());
            writer.WriteAttributeString("ExtraLineChild", IsPKGeneratedLineItemChild.ToString());

            // If common is a child of a MWG, this will be set
            if (!string.IsNullOrWhiteSpace(common.PKGeneratedLineID))
            {
                // The attribute is written only when a generated-line ID is present, so readers
                // must treat it as optional.
                writer.WriteAttributeString("PKGeneratedLineID", common.PKGeneratedLineID);
            }

            // Add < CommonBOMS>
            writer.WriteStartElement("CommonBOMS");
            // BOM entries here serialize straight into the writer. The group overload below writes
            // each entry as a raw string instead.
            common.MultiLevelBOM.ScriptHistory.WriteXmlSerialization(writer);

            // Loop and write a common BOM per <CommonBOM>
            foreach (MultilevelBom oBOMCommon in common.MultiLevelBOM)
            {
                writer.WriteStartElement("CommonBOM");
                oBOMCommon.GetSerialization(writer);
                writer.WriteEndElement();
            }

            // Close <CommonBOMS>
            writer.WriteEndElement();

            // Add <Windows>
            writer.WriteStartElement("Windows");

            // Loop the windows and write multi-level BOM for each
            foreach (AWindow win in common.Windows)
            {
                // Open <Window>
                writer.WriteStartElement("Window");
                writer.WriteAttributeString("Value", win.ID.ToString());

                // Write the BOM logic statistics for the window
                win.MultiLevelBOM.ScriptHistory.WriteXmlSerialization(writer);

                // Open <BOMS>
                writer.WriteStartElement("BOMS");
                foreach (MultilevelBom oBOMWin in win.MultiLevelBOM)
                {
                    writer.WriteStartElement("BOM");
                    oBOMWin.GetSerialization(writer);
                    writer.WriteEndElement();
                }

                // Close <BOMS>
                writer.WriteEndElement();

                // Close <Window>
                writer.WriteEndElement();
            }

            // Close <Windows>
            writer.WriteEndElement();

            // Write Closing LineItemBOM Tag
            writer.WriteEndElement();

            // Write the Serialization
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public static string GenerateMultiLevelBOMForLineItem(AMullWindowGroup oMWG, bool IsPKGeneratedLine, bool IsPKGeneratedLineItemChild)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, CommonLibrary.XmlSettingHelper.GetSettings());

            // Write the Opening LineItemBOM Tag
            writer.WriteStartElement("LineItemBOM");

            // Write the LineItemBOM Opening/Closing Tag Attributes
            writer.WriteAttributeString("Value", oMWG.ID.ToString());
            writer.WriteAttributeString("Multi", true.ToString());
            writer.WriteAttributeString("ExtraLine", IsPKGeneratedLine.ToString());
            writer.WriteAttributeString("ExtraLineChild", IsPKGeneratedLineItemChild.ToString());

            // Generated lines have their BOM built here, just before writing, since they were not
            // part of the earlier per-group pass.
            if (IsPKGeneratedLine)
            {
                oMWG.GenerateBOM();
            }

            // Add < CommonBOMS>
            writer.WriteStartElement("CommonBOMS");
            oMWG.CommonDLL.MultiLevelBOM.ScriptHistory.WriteXmlSerialization(writer);

            // Loop and write a common BOM per <CommonBOM>
            foreach (MultilevelBom oBOMCommon in oMWG.CommonDLL.MultiLevelBOM)
            {
                writer.WriteStartElement("CommonBOM");
                // Raw strings are written unchecked, so each entry's serialization must already be
                // well-formed XML.
                writer.WriteRaw(oBOMCommon.GetSerialization());
                writer.WriteEndElement();
            }

            // Close <CommonBOMS>
            writer.WriteEndElement();

            // Add <Windows>
            writer.WriteStartElement("Windows");

            // Loop the windows and write multi-level BOM for each
            foreach (AWindow win in oMWG.Windows)
            {
                // Windows without a multi-level BOM are left out entirely rather than written as
                // empty Window elements.
                if (win.MultiLevelBOM != null)
                {
                    // Open <Window>
                    writer.WriteStartElement("Window");
                    writer.WriteAttributeString("Value", win.ID.ToString());

                    // Write the BOM logic statistics for the window
                    win.MultiLevelBOM.ScriptHistory.WriteXmlSerialization(writer);

                    // Open <BOMS>
                    writer.WriteStartElement("BOMS");
                    foreach (MultilevelBom oBOMWin in win.MultiLevelBOM)
                    {
                        writer.WriteStartElement("BOM");
                        writer.WriteRaw(oBOMWin.GetSerialization());
                        writer.WriteEndElement();
                    }

                    // Close <BOMS>
                    writer.WriteEndElement();

                    // Close <Window>
                    writer.WriteEndElement();
                }
            }

            // Close <Windows>
            writer.WriteEndElement();

            // Write Closing LineItemBOM Tag
            writer.WriteEndElement();

            // Write the Serialization
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        private static void GenerateBOM(ParadigmPlusAppConfig appConfig, ConfiguratorAppObject configAppObject, AMullWindowGroup oMWG, bool useUxConfigurator)
        {
            // Generate Pricing prior to running Multi-Level BOM logic
            // Unless control is enabled to do so
            // Let's also add timing data
            if (!appConfig.SkipPricingBeforeGenerateBOM)
            {
                DateTime PriceDT = DateTime.Now;
                oMWG.CommonDLL.Pricing();
                // Timing is recorded only when a config object asks for performance data and a
                // recorder is registered. Otherwise pricing runs untimed.
                if ((configAppObject != null)
                    && (configAppObject.RecordPerformanceData == true)
                    && (AddPerformanceDataStatic.AddPerformanceDataObject != null))
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
                        PriceDT, DateTime.Now, TimedInfoOperation.BOMCalculation_Single, true, ConfiguratorTypes.WindowAndDoor,

                        //  This information isn't spot-on if GG because of multiple units..
                        //  but it is a rough estimate and we'll be able to determine.. e..g.
                        // 		Quantity is likely to  1, #roomtypes greated than 1, and  WindowGroup indexes >0
                        Windowset.GetIdentifierForWindowSetList(oMWG.CommonDLL.WindowSets),

                        configAppObject.ConfiguratorSessionID, useUxConfigurator, oMWG.DataAccess.CurrentBrandID);
                }

            }


            // The parent's BOM is generated before its children's.
            oMWG.GenerateBOM();

            // Also make the BOMS inside mull group
            foreach (AMullWindowGroup oChildMWG in oMWG.Children)
            {
                GenerateBOM(appConfig, configAppObject, oChildMWG, useUxConfigurator);
            }
        }

        public sealed override string GetSerialization(bool LookAtWrapUnitSeparately, bool RecalculateGrouping, int PKVersion)
        {
            // Default serialization parameters are used when none are given.
            return GetSerialization(LookAtWrapUnitSeparately, RecalculateGrouping, PKVersion, new PKSerializationParams());
        }

        public sealed override string GetSerialization(bool LookAtWrapUnitSeparately, int PKVersion, bool forHashCode, bool RecalculateGrouping)
        {
            PKSerializationParams pKSerializationParams = new PKSerializationParams() { ForHashCode = forHashCode };
            return GetSerialization(LookAtWrapUnitSeparately, RecalculateGrouping, PKVersion, pKSerializationParams);
        }

        public sealed override string GetSerialization(bool LookAtWrapUnitSeparately, int PKVersion, bool forHashCode, bool RecalculateGrouping, bool UseBoneyardMatching, int iMatchingLevel, bool BoneyardIncludeMulls)
        {
            // Stock-unit matching comes from the app config, so it must be set before this
            // overload is called.
            PKSerializationParams pKSerializationParams = new PKSerializationParams() { ForHashCode = forHashCode, ResolveADPStockUnitMatching = m_oParadigmPlusAppConfig.ResolveADPStockUnitMatching };
            return GetSerialization(LookAtWrapUnitSeparately, RecalculateGrouping, PKVersion, pKSerializationParams);
        }

        #endregion

    }
}
