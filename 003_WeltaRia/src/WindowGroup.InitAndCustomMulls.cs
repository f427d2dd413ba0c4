/*
 * Holds part of a window group's behaviour: setup of defaults, rebuilding from a clone snapshot,
 * field-backed properties, and the custom placement of mulls between window sets laid out on a
 * row/column grid. InitVars fills every collection and string field and wires list events, and the
 * other members rely on those values being there. AddVerticalMullsCustom and
 * AddHorizontalMullsCustom each create mull objects through DataAccess and LibraryObject and link
 * them to window sets and windows, then end with ResetMullToWindowReferences so the window-side
 * links match the new mull lists. SetDefaultFacingCustom and SetStartXReferenceCustom use the same
 * grid-position checks to pick facings and X offset references. Mull question changes go through
 * TrackMullQuestionChange, which records the old question, applies the answer and runs the library
 * hooks inside performance counting and error handling.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public partial class WindowGroup : AWindowGroup
    {
        #region Clone -- Copy Any New Properties to ApplySnapshotForClone!

        #region Apply Snapshot

        /// <summary>
        /// Copies the snapshot's scalar settings onto this group, takes the child line item masters
        /// through SmartClone, and then rebuilds the unit configuration by loading the snapshot's
        /// XML DOM through LoadSerialization.
        /// </summary>
        private void ApplySnapshotForClone(WindowGroupCloneSnapshot snapshot, bool cloningImmediately)
        {
            this.ID = snapshot.WindowGroupID;
            this.CallConfiguratorOnQtyChange = snapshot.CallConfiguratorOnQtyChange;
            this.CanGenerateBOM = snapshot.CanGenerateBOM;
            this.ScreensRequired = snapshot.ScreensRequired;
            this.Quantity = snapshot.Quantity;
            this.LineItemMasterID = snapshot.LineItemMasterID;
            this.Context = snapshot.Context;
            this.ParentConfiguratorType = snapshot.ParentConfiguratorType;
            this.ChildLineItemMasters = snapshot.ChildLineItemMasters.SmartClone(false, false, false);

            // Both branches pass the same arguments to LoadSerialization. The only difference is
            // that a deferred clone holds the snapshot's LockObject while the DOM is fetched and
            // loaded, so other code that locks the same object waits until the load is done.
            if (cloningImmediately)
            {
                LoadSerialization(
                    myXmlDocument: snapshot.GetUnitConfigDOM(),
                    CheckPKUpdate: false,
                    NewLineItemIDs: false,
                    oPrefs: null,
                    writeMessagesNode: false);
            }
            else
            {
                lock (snapshot.LockObject)
                {
                    LoadSerialization(
                        myXmlDocument: snapshot.GetUnitConfigDOM(),
                        CheckPKUpdate: false,
                        NewLineItemIDs: false,
                        oPrefs: null,
                        writeMessagesNode: false);
                }
            }
        }

        #endregion

        #endregion

        //Fix for STAF 74 Issue: Scenario tab is missing in 3.0.16 Dynamic Quote (Begin)
        public sealed override void Sort()
        {
            // Sorts the mull-group list and the window-set list in place, each through its own
            // SortMe.
            mullWindowGroups.SortMe();
            WindowSets.SortMe();
        }
        //Fix for STAF 74 Issue: Scenario tab is missing in 3.0.16 Dynamic Quote (End)




        #region Properties

        public override float ROHeight
        {
            // These accessors only read and write their backing fields. InitVars gives them their
            // starting values: 0 for the floats and an empty string for the strings.
            get { return m_fROHeight; }
            set { m_fROHeight = value; }
        }

        public override float ROWidth
        {
            get { return m_fROWidth; }
            set { m_fROWidth = value; }
        }

        public sealed override string OverallRO
        {
            get { return m_sOverallRO; }
            set { m_sOverallRO = value; }
        }

        public override string OverAllUnitSize
        {
            get { return m_sOverAllUnitSize; }
            set { m_sOverAllUnitSize = value; }
        }

        public override string UValue
        {
            get { return m_sUValue; }
            set { m_sUValue = value; }
        }

        public override string AirInfiltration1
        {
            get { return m_sAirInfiltration1; }
            set { m_sAirInfiltration1 = value; }
        }

        public override string AirInfiltration2
        {
            get { return m_sAirInfiltration2; }
            set { m_sAirInfiltration2 = value; }
        }

        public override string DPRating
        {
            get { return m_sDPRating; }
            set { m_sDPRating = value; }
        }

        public override string SolarHeatGain
        {
            get { return m_sSolarHeatGain; }
            set { m_sSolarHeatGain = value; }
        }

        public override string VisibleLightTransmittance
        {
            get { return m_sVisibleLightTransmittance; }
            set { m_sVisibleLightTransmittance = value; }
        }

        public override string SolarHeatGain2
        {
            get { return m_sSolarHeatGain2; }
            set { m_sSolarHeatGain2 = value; }
        }

        public override string VisibleLightTransmittance2
        {
            get { return m_sVisibleLightTransmittance2; }
            set { m_sVisibleLightTransmittance2 = value; }
        }

        public override string UValue2
        {
            get { return m_sUValue2; }
            set { m_sUValue2 = value; }
        }

        public override string WarehouseLocation
        {
            get { return m_sWarehouseLocation; }
            set
            {
                // A null value is stored as an empty string, and a longer value is cut to its
                // first 50 characters. For example, a 60-character location keeps characters 0 to
                // 49, and one of exactly 50 characters is stored unchanged.
                if (value != null)
                {
                    if (value.Length > 50)
                    {
                        m_sWarehouseLocation = value.Substring(0, 50);
                    }
                    else
                    {
                        m_sWarehouseLocation = value;
                    }
                }
                else
                {
                    m_sWarehouseLocation = "";
                }
            }
        }

        public override ZALDETIA.CommonLibrary.NameValue.clsNameValueList ExtraFields
        {
            get { return m_oExtraFields; }
            set { m_oExtraFields = value; }
        }

        public override string LongDescription
        {
            get { return m_sLongDescription; }
            set { m_sLongDescription = value; }
        }

        public override string ShortDescription
        {
            get { return m_sShortDescription; }
            set { m_sShortDescription = value; }
        }

        public override string LongConfigDescription
        {
            get { return m_sLongConfigDescription; }
            set { m_sLongConfigDescription = value; }
        }

        public override string ShortConfigDescription
        {
            get { return m_sShortConfigDescription; }
            set { m_sShortConfigDescription = value; }
        }

        [Obsolete("FinishFacilityID should no longer be used. Use FinishFacilityIdentifier instead.", false)]
        public sealed override Guid FinishFacilityID
        {
            get
            {
                // Always returns Guid.Empty, whatever was loaded. The facility value is read
                // through FinishFacilityIdentifier instead.
                return Guid.Empty;
            }
        }

        public sealed override string FinishFacilityIdentifier
        {
            get
            {
                // Read-only here. It returns the string field, which InitVars sets to "0".
                return m_gFinishFacilityID;
            }
        }

        /// <summary>
        /// An auto-property that InitVars does not touch, so it starts at the int default of 0.
        /// </summary>
        public sealed override int ClientStockUnitID { get; set; }
          
      

        public override float OABrickmouldWidth
        {
            get { return m_fOABrickmouldWidth; }
            set { m_fOABrickmouldWidth = value; }
        }

        public override float OABrickmouldHeight
        {
            get { return m_fOABrickmouldHeight; }
            set { m_fOABrickmouldHeight = value; }
        }

        public sealed override ZALDETIA.CommonLibrary.NameValue.clsNameValueLists CustomFieldCollection
        {
            get { return m_alCustomFieldCollection; }
            set { m_alCustomFieldCollection = value; }
        }


        public override string Category1
        {
            get { return m_sCategory1; }
            set { m_sCategory1 = value; }
        }

        public override string Category2
        {
            get { return m_sCategory2; }
            set { m_sCategory2 = value; }
        }

        public override string Category3
        {
            get { return m_sCategory3; }
            set { m_sCategory3 = value; }
        }

        public override string Category4
        {
            get { return m_sCategory4; }
            set { m_sCategory4 = value; }
        }

        public override string Category5
        {
            get { return m_sCategory5; }
            set { m_sCategory5 = value; }
        }

        //produce category
        public override string UnitType
        {
            // Like the category strings, these product fields start as empty strings in InitVars.
            get { return m_sUnitType; }
            set { m_sUnitType = value; }
        }

        public override string Series
        {
            get { return m_sSeries; }
            set { m_sSeries = value; }
        }

        public override string Family
        {
            get { return m_sFamily; }
            set { m_sFamily = value; }
        }

        public override string CategoryCode
        {
            get { return m_sCategoryCode; }
            set { m_sCategoryCode = value; }
        }

        public override float Weight
        {
            get { return m_fWeight; }
            set { m_fWeight = value; }
        }

        public override float ShippingVolume
        {
            get { return m_fShippingVolume; }
            set { m_fShippingVolume = value; }
        }

        public override System.Collections.ArrayList LineColors
        {
            get { return m_alLineColors; }
            set { m_alLineColors = value; }
        }

        /// <summary>
        /// InitVars sets ComputingPricingForDisplay to false. LoadingConfiguration gets no value
        /// there and keeps the bool default of false.
        /// </summary>
        public override bool ComputingPricingForDisplay { get; set; }

        public override bool LoadingConfiguration { get; set; }

        #endregion

        #region "Initialization"

        /// <summary>
        /// Puts the group into its default state. It creates a new ID, builds every list and
        /// name-value collection empty, sets text fields to "" and numeric fields to 0, and sets
        /// the flags. It also subscribes to the window-set list's added and deleted events and to
        /// the SubUnits window added and removed events. Other members read these collections and
        /// strings without null checks, so this must run before they are used.
        /// </summary>
        private void InitVars()
        {
            // Each call creates a new Guid. ApplySnapshotForClone assigns ID from the snapshot
            // afterwards.
            m_gID = Guid.NewGuid();
            m_bDisposing = false;

            ShowWindowSetDimensionsFirstOnUXConfigurator = true;
    

            windowSets = new WindowSetList();   //was an array list
            // These handlers are attached to the list created on the line above, so each event
            // raised by that list reaches this group.
            windowSets.WindowSetAdded += WindowSetIsAdded;
            windowSets.WindowSetDeleted += WindowSetIsDeleted;
            windowSets.AWindowSetDeleted += AWindowSetIsDeleted;
            this.hmulls = new MullList();  //was an array list
            this.leadtime = -1;
            this.m_AvailableDiscounts = new ZALDETIA.CommonLibrary.DiscountInfoList();
            this.m_AvailablePromotions = new ZALDETIA.CommonLibrary.PromotionList();
            m_lWarrantiesAvailable = new ZALDETIA.CommonLibrary.WarrantyList();
            // The pricing version starts as Unknown and the StartYs calculation version as None
            // until something assigns them.
            this.m_ePricingVersion = ZALDETIA.CommonLibrary.PricingVersions.Unknown;
            this.m_eCalculateStartYsVersion = WeltaRia.CalculateStartYsVersions.None;
            this.alAdditionalLines = new CommonList();
            this.m_alAdditionalLinesOriginal = new CommonList();
            this.alAdditionalLinesIDs = new ArrayList();
            m_alReportValues = new CommonLibrary.NameValue.clsNameValueList();
            this.bCallConfiguratorOnQtyChange = false;
            m_bDrawEntireUnitDimensions = false; // Default to false... No need for them to be ON.
            m_bGenerateBOM = true;
            m_fRotationAngle = 0;
            this.fQuantity = 0.0f;
            m_sOverallRO = "";
            m_sLongDescription = "";
            m_sShortDescription = "";
            m_sLongConfigDescription = "";
            m_sShortConfigDescription = "";
            m_fROHeight = 0.0f;
            m_fROWidth = 0.0f;
            m_sOverAllUnitSize = "";
            m_sUValue = "";
            m_sDPRating = "";
            m_sSolarHeatGain = "";
            m_sVisibleLightTransmittance = "";
            m_sAirInfiltration1 = "";
            m_sAirInfiltration2 = "";
            m_sUValue2 = "";
            m_sSolarHeatGain2 = "";
            m_sVisibleLightTransmittance2 = "";
            m_fOABrickmouldWidth = 0.0f;
            m_fOABrickmouldHeight = 0.0f;
            m_sWarehouseLocation = "";
            // The identifier starts as the string "0", not as an empty string.
            m_gFinishFacilityID = "0";
            m_oExtraFields = new ZALDETIA.CommonLibrary.NameValue.clsNameValueList();
            m_alCustomFieldCollection = new ZALDETIA.CommonLibrary.NameValue.clsNameValueLists();

            m_sSeries = "";
            m_sFamily = "";
            m_sUnitType = "";
            m_sCategory1 = "";
            m_sCategory2 = "";
            m_sCategory3 = "";
            m_sCategory4 = "";
            m_sCategory5 = "";
            m_fWeight = 0.0f;
            m_fShippingVolume = 0.0f;
            m_sCategoryCode = "";
            m_alLineColors = new ArrayList();

          
            #region Rapid Response Initialization code
            m_bRapidResponse = false;
            m_iRapidResponseReasonID = 0;
            #endregion

            m_oBrokenOutDescriptionList = new System.Collections.Generic.List<clsBrokenOutDescription>();


            m_bNeedsExtraServerProcessing = false;

            m_isFromQuoteTemplate = false;

            #region Grow Initialize
            // Writes the field directly rather than the GrowSize property, so GrowSizeChanged is
            // not run during initialization.
            m_bGrowSize = true;
            m_oDimensions = new DimensionList();

            eTipToTipType = TipToTipTypes.None;
            m_oTipToTipDimensions = new DimensionList();
            #endregion
            // Begin TT#3877 - Brick mould thickness shows on plan cartouches when it shouldn't.
            m_sCommentRoomField = "";
            // Before this line the comment room field is cleared to an empty string. After it, the
            // two lines cast SubUnits to WindowList to hook its window events, so SubUnits must
            // already be a WindowList when InitVars runs.
            TipToTipCallSizeVisible = false;
            // End TT#3877 - Brick mould thickness shows on plan cartouches when it shouldn't.
            ((WindowList)this.SubUnits).WindowAdded += this.SubUnits_WindowAdded;
            ((WindowList)this.SubUnits).WindowRemoved += this.SubUnits_WindowRemoved;

            ComputingPricingForDisplay = false;

            // Context, child masters and parent configurator type get placeholders here.
            // ApplySnapshotForClone overwrites all three when cloning.
            Context = WindowGroupContexts.Unknown;
            ChildLineItemMasters = new LineItemMasterList();
            ParentConfiguratorType = null;
            _extraFieldRepo = new ExtraFieldRepository();
        }
        #endregion



        /// <summary>
        /// Fetches the standard window-group object from this group's own DataAccess. The overload
        /// accepts another data access, and its cast throws if that object is not an AWindowGroup.
        /// </summary>
        private AWindowGroup GetWindowGroup()
        {
            return GetWindowGroup(this.DataAccess);
        }
        private AWindowGroup GetWindowGroup(WeltaRia.Data.IDataAccess dataAccess)
        {
            return (AWindowGroup)dataAccess.GetWindowGroupStandardObject();
        }
        #region Rapid Response Stuff

        public override bool RapidResponse
        {
            get
            {
                return m_bRapidResponse;
            }
            set
            {
                m_bRapidResponse = value;
            }
        }

        public override int RapidResponseReasonID
        {
            get
            {
                return m_iRapidResponseReasonID;
            }
            set
            {
                m_iRapidResponseReasonID = value;
            }
        }
        #endregion


        /// <summary>
        /// PricingDate and MarkupDate read and write the same field, m_dtMarkupDate, so setting one
        /// changes the value the other returns.
        /// </summary>
        public override DateTime PricingDate
        {
            get { return m_dtMarkupDate; }
            set { m_dtMarkupDate = value; }
        }


        public override DateTime MarkupDate
        {
            get { return m_dtMarkupDate; }
            set { m_dtMarkupDate = value; }
        }

        public override ZALDETIA.CommonLibrary.PricingVersions PricingVersion
        {
            get { return m_ePricingVersion; }
            set { m_ePricingVersion = value; }
        }

        public override ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
        {
            get { return m_oQuote; }
            set { m_oQuote = value; }
        }

        public override LineItemMasterList ChildLineItemMasters { get; set; }
        
        public override ConfiguratorTypes? ParentConfiguratorType { get; set; }

        public override bool NeedsExtraServerProcessing
        {
            get { return m_bNeedsExtraServerProcessing; }
            set { m_bNeedsExtraServerProcessing = value; }
        }

        /// <summary>
        /// Numbers every window consecutively from 0, going through the window sets in list order
        /// and then through each set's windows. For example, sets holding 2 and 3 windows get
        /// SeqIDs 0 and 1, then 2, 3 and 4.
        /// </summary>
        private void CalculateSeqID()
        {
            int i = 0;

            foreach (AWindowset ws in this.WindowSets)
            {
                foreach (AWindow w in ws.Windows)
                {
                    w.SeqID = i;
                    i++;
                }
            }
        }

        public override List<clsBrokenOutDescription> BrokenOutDescriptions
        {
            get
            {
                return m_oBrokenOutDescriptionList;
            }
            set
            {
                m_oBrokenOutDescriptionList = value;
            }
        }

        #region Comment Code

        public override string CommentRoomField
        {
            get
            {
                return m_sCommentRoomField;
            }
            set
            {
                m_sCommentRoomField = value;
            }
        }

        public override bool FromQuoteTemplate
        {
            get { return m_isFromQuoteTemplate; }
            set { this.m_isFromQuoteTemplate = value; }
        }
        #endregion

        /// <summary>
        /// The getter always returns an empty string, and the setter discards its value.
        /// </summary>
        [Obsolete("Replaced by the ManufacturingBranchName property on the MIREVELCommon class.")]
        public override string ManufacturingBranchID { get { return string.Empty; } set { } }

        /// <summary>
        /// Does nothing in this class. ErrorMessage is left as the caller passed it.
        /// </summary>
        public override void ApplyCustomOptions(string CustomOptionsXml, ref string ErrorMessage)
        {
        }
        /// <summary>
        /// For each window set that has a set to its right in its first row and no right mull yet,
        /// this creates a vertical mull along the set's left start point. Its width is the mull's
        /// Value and its height is the set's height. The mull is then stretched upward through
        /// stacked sets that share the same next set. It is linked as a right mull of the sets it
        /// passes and as a left mull of the next set, and it absorbs any existing vertical mulls
        /// that start at the same X within its span. Window references are rebuilt once, after
        /// every set has been processed.
        /// </summary>
        public override void AddVerticalMullsCustom()
        {
            foreach (AWindowset oWS in this.WindowSets)
            {
                if (!NoUnitOnRightCustom(oWS) && oWS.RightMull == null)
                {
                    //Add a new mull line between two window sets
                    Mull oMull = (Mull)this.DataAccess.GetWindowSetVMull(oWS.WSID);
                    // The library object initializes the new mull for this group and set, and
                    // MullHelper validates it before any position or size is assigned.
                    this.LibraryObject.InitializeMull(oMull, this, oWS);
                    MullHelper mullHelper = new MullHelper(oMull, this, oWS);
                    mullHelper.EnsureValid(false);
                    oMull.StartX = oWS.StartX;
                    oMull.StartY = oWS.StartY;
                    oMull.Width = oMull.Value;
                    oMull.Height = oWS.Height;
                    oMull.WSID = oWS.WSID;

                    // The walk continues only while the above set's next set is the same as this
                    // set's next set. It stops at the first set above that borders a different
                    // neighbour, so the mull does not reach sets it does not touch.
                    AWindowset oAboveWS = this.GetAboveWindowSet(oWS);
                    while (oAboveWS != null &&
                                this.GetNextWindowSet(oAboveWS) == this.GetNextWindowSet(oWS))  //add this so the mull won't extend past the begining into windowsets that are not connected to this mull directly
                    {
                        // Each step reaches to the top of the current above set. For example, this
                        // set has StartY 0 and height 30, and the set above has StartY 30 and
                        // height 40, giving 30 + 40 - 0 = 70.
                        oMull.Height = oAboveWS.StartY + oAboveWS.Height - oWS.StartY;

                        //only a certain number of windowsets can be connected to a particular mull (3 below & 3 above), so looking above is all that we are doin to get the right
                        //connection and below is handled in the method that call this method.  We are mimicing the functionality in the unitconfigurator.
                        if (this.mulls.Contains(oAboveWS.RightMull))
                        {
                            // The above set's previous right mull is taken out of the group's
                            // list, so the group lists only the new spanning mull for that edge.
                            this.mulls.Remove(oAboveWS.RightMull);
                        }
                        oAboveWS.RightMulls.Add(oMull);
                        oAboveWS = this.GetAboveWindowSet(oAboveWS);
                    }

                    this.mulls.Add(oMull);
                    oWS.RightMulls.Add(oMull);
                    this.GetNextWindowSet(oWS).LeftMulls.Add(oMull);

                    MullList alRemoves = new MullList();
                    // Any vertical mull that starts at the same X and begins inside this mull's
                    // vertical span is merged. The new mull's height is stretched to that mull's
                    // bottom, and the old mull is queued for removal.
                    foreach (Mull oExistingMull in this.mulls)
                    {
                        if (oExistingMull != oMull &&
                            !alRemoves.Contains(oExistingMull) &&
                            oExistingMull.MullOrientation == MullOrientations.Vertical &&
                            oExistingMull.StartX == oMull.StartX &&
                            oExistingMull.StartY >= oMull.StartY &&
                            oExistingMull.StartY < oMull.StartY + oMull.Height)
                        {
                            // For example, the new mull starts at StartY 0 with height 70, and an
                            // existing mull at the same X starts at 50 with height 40. It
                            // qualifies because 0 <= 50 < 70, so the new height becomes 50 + 40 -
                            // 0 = 90.
                            oMull.Height = oExistingMull.StartY + oExistingMull.Height - oMull.StartY;
                            alRemoves.Add(oExistingMull);
                        }
                    }
                    //remove duplicate mulls
                    foreach (Mull oRemoveMull in alRemoves)
                    {
                        // Merged mulls are gathered first and removed in this second loop, so
                        // this.mulls is not changed while the loop above enumerates it. Each
                        // merged mull is detached from every set's left and right lists, and only
                        // then from the group.
                        foreach (AWindowset oTempWS in this.WindowSets)
                        {
                            if (oTempWS.LeftMulls.Contains(oRemoveMull))
                                oTempWS.LeftMulls.Remove(oRemoveMull);
                            if (oTempWS.RightMulls.Contains(oRemoveMull))
                                oTempWS.RightMulls.Remove(oRemoveMull);
                        }
                        if (this.mulls.Contains(oRemoveMull))
                            this.mulls.Remove(oRemoveMull);
                    }
                }
            }
            // Runs once after every window set has been handled, so the window-side references
            // match the final mull lists.
            ResetMullToWindowReferences();
        }
        /// <summary>
        /// Returns true unless another set occupies this set's first row at a column past this
        /// set's highest column. For example, a set in columns 0 to 1 of row 2 returns false if
        /// another set sits in row 2 at column 2 or higher.
        /// </summary>
        private bool NoUnitOnRightCustom(AWindowset oWS)
        {
            bool bRet = true;
            int iRow = oWS.GridPositions.GetFirstRow();
            int iCol = oWS.GridPositions.GetMaxColumn();

            foreach (AWindowset oTempWS in this.WindowSets)
            {
                if (oTempWS.Equals(oWS)) continue;

                if (oTempWS.GridPositions.HasRow(iRow) &&
                    oTempWS.GridPositions.HasColumnEqualOrGreater(iCol + 1))
                {
                    bRet = false;
                    break;
                }
            }

            return bRet;
        }

        #region AddHorizontalMullsCustom
        /// <summary>
        /// Clears the window references held by the group's mull list and by every set's mull list,
        /// then rebuilds references set by set and window by window. All clearing finishes before
        /// any rebuilding starts, so nothing added in the second loop is wiped by the first.
        /// </summary>
        public sealed override void ResetMullToWindowReferences()
        {
            this.mulls.ClearWindowReferences();
            foreach (AWindowset oTempws in this.windowSets)
            {
                oTempws.mulls.ClearWindowReferences();
            }

            foreach (AWindowset oTempws in this.windowSets)
            {
                oTempws.AddMullToWindowSetReferences();

                foreach (AWindow oWindow in oTempws.Windows)
                {
                    oWindow.AddMullToWindowReferences();
                }
            }
        }
        /// <summary>
        /// Sets in column zero face Exterior, sets with no unit to their right face Interior, and
        /// all other sets keep their facing. A set that is both in column zero and in the last
        /// column gets Exterior, because the else branch is skipped. A NotSupported facing is never
        /// overwritten.
        /// </summary>
        public override void SetDefaultFacingCustom()
        {
            foreach (AWindowset oWS in this.WindowSets)
            {
                if (oWS.GridPositions.InColumnZero())
                {
                    if (oWS.Facing != FacingTypes.NotSupported)
                        oWS.Facing = FacingTypes.Exterior;
                }
                else
                {
                    if (NoUnitOnRightCustom(oWS)) // Last Column
                    {
                        if (oWS.Facing != FacingTypes.NotSupported)
                            oWS.Facing = FacingTypes.Interior;
                    }
                }
            }
        }

        /// <summary>
        /// For each set above row zero that has a set in the row below sharing its columns, this
        /// creates a horizontal mull at the set's start point. Its height is the mull's Value and
        /// its width is the set's width, and it is added to the group's mull list. The mull becomes
        /// a bottom mull of this set's windows and of the windows of earlier sets in the same row,
        /// and the top mull of every window in the lower sets. Window references are rebuilt at the
        /// end.
        /// </summary>
        public override void AddHorizontalMullsCustom()
        {
            foreach (AWindowset oWS in this.WindowSets)
            {
                if (!oWS.GridPositions.InRowZero())
                {
                    if (WindowSetBelowCustom(oWS))
                    {
                        ArrayList alLowerWindowSets = GetLowerWindowSetsCustom(oWS, oWS.GridPositions.GetFirstRow(), oWS.GridPositions.GetColumns());
                        if (alLowerWindowSets.Count > 0)
                        {
                            //Add a new mull line between two window sets
                            Mull oMull = (Mull)this.DataAccess.GetWindowSetHMull(oWS.WSID);
                            this.LibraryObject.InitializeMull(oMull, this, oWS);
                            MullHelper mullHelper = new MullHelper(oMull, this, oWS);
                            mullHelper.EnsureValid(false);
                            oMull.StartX = oWS.StartX;
                            oMull.StartY = oWS.StartY;
                            oMull.Height = oMull.Value;
                            oMull.Width = oWS.Width;
                            this.mulls.Add(oMull);
                            // Walks backward through WindowSets list order, starting just before
                            // this set, and collects windows while each earlier set shares this
                            // set's first row. It depends on sets of the same row sitting next to
                            // each other in the list.
                            AWindowset oTempWS = this.WindowSets[this.WindowSets.IndexOf(oWS) - 1];
                            WindowList allTempWindows = new WindowList();
                            allTempWindows.AddRange(oWS.Windows);

                            while (oTempWS != null && oTempWS.GridPositions.GetFirstRow() == oWS.GridPositions.GetFirstRow())
                            {
                                allTempWindows.AddRange(oTempWS.Windows);
                                oTempWS = this.WindowSets[this.WindowSets.IndexOf(oTempWS) - 1];
                            }
                            foreach (AWindow oWindow in allTempWindows)
                            {
                                // The Contains check stops a window from getting the same mull
                                // twice when several sets are gathered.
                                if (!oWindow.BottomMulls.Contains(oMull)) // not being used
                                    oWindow.BottomMulls.Add(oMull);
                            }
                            foreach (AWindowset oLowerTempWS in alLowerWindowSets)
                            {
                                // Plain assignment replaces any earlier TopMull. When several
                                // upper sets sit over the same lower set, the mull created last
                                // wins.
                                foreach (AWindow oWindow in oLowerTempWS.Windows)
                                    oWindow.TopMull = oMull;
                            }
                        }
                    }
                }
            }
            ResetMullToWindowReferences();
        }

        /// <summary>
        /// Returns every other set that has row iRow - 1 and passes HasColumn for the given column
        /// list, in WindowSets order. An empty list means no set was found below.
        /// </summary>
        private ArrayList GetLowerWindowSetsCustom(AWindowset oCurrentWS, int iRow, ArrayList alColumns)
        {
            ArrayList alRet = new ArrayList();
            foreach (AWindowset oTempWS in this.WindowSets)
            {
                if (!oTempWS.Equals(oCurrentWS))
                {
                    if (oTempWS.GridPositions.HasRow(iRow - 1) &&
                        oTempWS.GridPositions.HasColumn(alColumns))
                    {
                        alRet.Add(oTempWS);
                    }
                }
            }

            return alRet;
        }
        /// <summary>
        /// Uses the same row and column test as GetLowerWindowSetsCustom, but stops at the first
        /// match and returns only whether one exists.
        /// </summary>
        private bool WindowSetBelowCustom(AWindowset oCurrentWS)
        {
            bool bRet = false;
            int iRow = oCurrentWS.GridPositions.GetFirstRow();
            ArrayList Columns = oCurrentWS.GridPositions.GetColumns();

            foreach (AWindowset oTempWS in this.WindowSets)
            {
                if (!oTempWS.Equals(oCurrentWS))
                {
                    if (oTempWS.GridPositions.HasRow(iRow - 1) &&
                        oTempWS.GridPositions.HasColumn(Columns))
                    {
                        bRet = true;
                        break;
                    }
                }
            }

            return bRet;
        }

        #endregion

        #region SetStartXReferenceCustom
        /// <summary>
        /// Gives every set except the one at grid position (0,0) an XOffSetRef. A set found to the
        /// left in any of its rows is preferred, and a set in the row below at its first column is
        /// used otherwise. If neither exists, it throws with the row and column numbers.
        /// </summary>
        public override void SetStartXReferenceCustom()
        {
            foreach (AWindowset oWS in this.WindowSets)
            {
                if (!oWS.GridPositions.InZeroZero())
                {
                    int iRow = oWS.GridPositions.GetFirstRow();
                    int iCol = oWS.GridPositions.GetFirstColumn();

                    if (HaveLeftUnitCustom(oWS.GridPositions.GetRows(), iCol, oWS))
                    {
                        AWindowset oLeftUnit = GetLeftUnitCustom(oWS.GridPositions.GetRows(), iCol, oWS);
                        oWS.XOffSetRef = oLeftUnit;
                    }
                    else if (HaveBelowUnitCustom(oWS, iRow, iCol))
                    {
                        AWindowset oBelowUnit = GetBelowUnitCustom(oWS, iRow, iCol);
                        oWS.XOffSetRef = oBelowUnit;
                    }
                    else
                    {
                        //Should not get here.. because all window sets should connect to each other
                        throw new System.Exception("logic error - can't find windowset next to or below current windowset " + iRow.ToString() + " " + iCol.ToString());
                    }
                }
            }
        }

        /// <summary>
        /// Looks for another set that has row iRow - 1 and column iCol. GetBelowUnitCustom below
        /// applies the same test and returns the first match in list order.
        /// </summary>
        private bool HaveBelowUnitCustom(AWindowset oCurrentWS, int iRow, int iCol)
        {
            bool bHave = false;

            foreach (AWindowset oTempWS in this.WindowSets)
            {
                if (!oCurrentWS.Equals(oTempWS))
                {
                    if (oTempWS.GridPositions.HasRow(iRow - 1) &&
                        oTempWS.GridPositions.HasColumn(iCol))
                    {
                        bHave = true;
                        break;
                    }
                }
            }

            return bHave;
        }

        private AWindowset GetBelowUnitCustom(AWindowset oCurrentWS, int iRow, int iCol)
        {
            AWindowset oBelowUnit = null;

            foreach (AWindowset oTempWS in this.WindowSets)
            {
                if (!oCurrentWS.Equals(oTempWS))
                {
                    if (oTempWS.GridPositions.HasRow(iRow - 1) &&
                        oTempWS.GridPositions.HasColumn(iCol))
                    {
                        oBelowUnit = oTempWS;
                        break;
                    }
                }
            }

            return oBelowUnit;
        }
        /// <summary>
        /// Checks column iCol - 1 across the given rows, then keeps moving one column left while
        /// iCol is above 0. For example, iCol = 3 checks columns 2, 1, 0 and then -1 before it
        /// gives up. The source set is never counted as its own neighbour.
        /// </summary>
        private bool HaveLeftUnitCustom(ArrayList Rows, int iCol, AWindowset aSource)
        {
            bool bHave = false;
            foreach (AWindowset oTempWS in this.WindowSets)
            {
                if (oTempWS.GridPositions.HasRow(Rows) &&
                    oTempWS.GridPositions.HasColumn(iCol - 1) &&
                    !aSource.Equals(oTempWS))
                {
                    bHave = true;
                    break;
                }
            }

            if (!bHave && iCol > 0)
            {
                bHave = HaveLeftUnitCustom(Rows, iCol - 1, aSource);
            }
            return bHave;
        }

        /// <summary>
        /// Uses the same leftward search as HaveLeftUnitCustom, but returns the set it finds. That
        /// is the first match in list order in the nearest column to the left, or null if none is
        /// found.
        /// </summary>
        private AWindowset GetLeftUnitCustom(ArrayList Rows, int iCol, AWindowset aSource)
        {
            //Set 99, 100, and 101 share the same X reference (set 99)
            AWindowset oLeftUnit = null;

            foreach (AWindowset oTempWS in this.WindowSets)
            {
                if (oTempWS.GridPositions.HasRow(Rows) &&
                    oTempWS.GridPositions.HasColumn(iCol - 1) &&
                    !aSource.Equals(oTempWS))
                {
                    oLeftUnit = oTempWS;
                    break;
                }
            }

            if (oLeftUnit == null && iCol > 0)
            {
                oLeftUnit = GetLeftUnitCustom(Rows, iCol - 1, aSource);
            }

            return oLeftUnit;

        }
        #endregion

        //***********************************************Start of Mull Question Change Event Functions***********************************//
        public override void MullQuestionChange(Mull mull, ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion)
        {
        }

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, ExtensibleMullAnswer answer, Mull mull)
        {
            // This overload passes AnsweredBy.User to the overload that takes an AnsweredBy value.
            TrackMullQuestionChange(question, answer, mull, AnsweredBy.User);
        }

        /// <summary>
        /// Starts a debug trace and, when ppl is set, a performance counter. It clones the question
        /// before changing it, so the hooks receive both the old and the new state, then sets
        /// AnsweredBy and the new answer and runs MullQuestionChangeWrapper. Exceptions go to
        /// clsPKError.HandleError and are rethrown only when it returns false. In that case the
        /// counter is not stopped and the trace is not ended.
        /// </summary>
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, ExtensibleMullAnswer answer, Mull mull, AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset TrackMullQuestionChange");

            ZALDETIA.CommonLibrary.ParadigmPerformance pmp = null;
            if (ppl != null)
            {
                pmp = ppl.AddCounter("Windowset Mull Question Change", "Windowset Mull Question Change");
                pmp.Start();
            }

            ExtensibleMullQuestion oldQuestion;
            // The clone must be taken before AnsweredBy and CurrentAnswer are assigned, or the old
            // question would already hold the new answer.
            oldQuestion = (ExtensibleMullQuestion)question.Clone();

            question.AnsweredBy = answeredBy;

            question.CurrentAnswer = answer;

            try
            {
                MullQuestionChangeWrapper(question, oldQuestion, mull);
            }
            catch (Exception ex)
            {
                // move the handling of the pop-up errors to client layer...
                if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
                    throw;
            }
            if (pmp != null)
                pmp.Stop();

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, string stringvalue, Mull mull)
        {
            TrackMullQuestionChange(question, stringvalue, mull, AnsweredBy.User);
        }

        /// <summary>
        /// Follows the same steps as the answer-object overload, but stores the new answer in
        /// CurrentStringValue.
        /// </summary>
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, string stringvalue, Mull mull, AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset TrackMullQuestionChange");

            ZALDETIA.CommonLibrary.ParadigmPerformance pmp = null;
            if (ppl != null)
            {
                pmp = ppl.AddCounter("Windowset Mull Question Change", "Windowset Mull Question Change");
                pmp.Start();
            }

            ExtensibleMullQuestion oldQuestion;
            oldQuestion = (ExtensibleMullQuestion)question.Clone();

            question.AnsweredBy = answeredBy;

            question.CurrentStringValue = stringvalue;

            try
            {
                MullQuestionChangeWrapper(question, oldQuestion, mull);
            }
            catch (Exception ex)
            {
                // move the handling of the pop-up errors to client layer...
                if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
                    throw;
            }
            if (pmp != null)
                pmp.Stop();
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, float floatvalue, Mull mull)
        {
            TrackMullQuestionChange(question, floatvalue, mull, AnsweredBy.User);
        }

        /// <summary>
        /// Follows the same steps as the answer-object overload, but stores the new answer in
        /// CurrentFloatValue.
        /// </summary>
        public sealed override void TrackMullQuestionChange(ExtensibleMullQuestion question, float floatvalue, Mull mull, AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset TrackMullQuestionChange");

            ZALDETIA.CommonLibrary.ParadigmPerformance pmp = null;
            if (ppl != null)
            {
                pmp = ppl.AddCounter("Windowset Mull Question Change", "Windowset Mull Question Change");
                pmp.Start();
            }

            ExtensibleMullQuestion oldQuestion;
            oldQuestion = (ExtensibleMullQuestion)question.Clone();

            question.AnsweredBy = answeredBy;

            question.CurrentFloatValue = floatvalue;

            try
            {
                MullQuestionChangeWrapper(question, oldQuestion, mull);
            }
            catch (Exception ex)
            {
                // move the handling of the pop-up errors to client layer...
                if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
                    throw;
            }
            if (pmp != null)
                pmp.Stop();
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }



        /// <summary>
        /// Calls the library object's before hook, then this group's MullQuestionChange, which is
        /// empty in this class, then the library object's after hook. Both hooks receive the group,
        /// the mull and the new and old questions.
        /// </summary>
        public void MullQuestionChangeWrapper(ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion, Mull mull)
        {
            this.libraryobject.BeforeMullQuestionChange(this, mull, NewQuestion, OldQuestion);
            MullQuestionChange(mull, NewQuestion, OldQuestion);
            this.libraryobject.AfterMullQuestionChange(this, mull, NewQuestion, OldQuestion);
        }



        #region Grow Functions
        public override DimensionList Dimensions
        {
            get
            {
                return m_oDimensions;
            }
            set
            {
                m_oDimensions = value;
            }
        }

        /// <summary>
        /// The setter stores the value and then always calls GrowSizeChanged, even if the value has
        /// not changed. It uses the same tracing, optional performance counting and HandleError
        /// rethrow rule as TrackMullQuestionChange.
        /// </summary>
        public override bool GrowSize
        {
            get { return m_bGrowSize; }
            set
            {
                WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup GrowSize Set");

                ZALDETIA.CommonLibrary.ParadigmPerformance pmp = null;
                if (ppl != null)
                {
                    pmp = ppl.AddCounter("WindowGroup GrowSize Changed", "WindowGroup GrowSize Changed");
                    pmp.Start();
                }

                m_bGrowSize = value;

                try
                {
                    GrowSizeChanged();
                }
                catch (Exception ex)
                {
                    if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
                        throw;
                }

                if (pmp != null)
                    pmp.Stop();

                WindowClassLibTraceHelper.EndDebugTrace(this);
            }
        }

        /// <summary>
        /// These grow and tip-to-tip flags only read and write their backing fields. Of these,
        /// InitVars sets only TipToTipType, to None.
        /// </summary>
        public override bool KeepGrowVisible
        {
            get { return bKeepGrowVisible; }
            set { bKeepGrowVisible = value; }
        }

        public sealed override TipToTipTypes TipToTipType
        {
            get { return eTipToTipType; }
            set { eTipToTipType = value; }
        }

        public sealed override bool TipToTipMasonryVisible
        {
            get { return bTipToTipMasonryVisible; }
            set { bTipToTipMasonryVisible = value; }
        }

        public sealed override bool TipToTipBrickMouldVisible
        {
            get { return bTipToTipBrickMouldVisible; }
            set { bTipToTipBrickMouldVisible = value; }
        }

        public sealed override bool TipToTipSashOpeningVisible
        {
            get { return bTipToTipSashOpeningVisible; }
            set { bTipToTipSashOpeningVisible = value; }
        }

        /// <summary>
        /// This flag only reads and writes its field, and InitVars gives it no value.
        /// </summary>
        public override bool OnceSpecialOrderApproved
        {
            get { return m_bOnceSpecialOrderApproved; }
            set { m_bOnceSpecialOrderApproved = value; }
        }

        public sealed override bool TipToTipGlassVisible
        {
            get { return bTipToTipGlassVisible; }
            set { bTipToTipGlassVisible = value; }
        }

        public sealed override bool TipToTipInsideJambVisible
        {
            get { return bTipToTipInsideJambVisible; }
            set { bTipToTipInsideJambVisible = value; }
        }

        public sealed override bool TipToTipROVisible
        {
            get { return bTipToTipROVisible; }
            set { bTipToTipROVisible = value; }
        }

        public sealed override bool TipToTipScreenVisible
        {
            get { return bTipToTipScreenVisible; }
            set { bTipToTipScreenVisible = value; }
        }

        public sealed override bool TipToTipGrilleVisible
        {
            get { return bTipToTipGrilleVisible; }
            set { bTipToTipGrilleVisible = value; }
        }

        public sealed override bool TipToTipUpperSashOnlyVisible
        {
            get { return bTipToTipUpperSashOnlyVisible; }
            set { bTipToTipUpperSashOnlyVisible = value; }
        }
        #endregion
    }
}
