namespace WeltaRia
{
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Preferences;
    using ZALDETIA.CommonLibrary.Quotation;
    using WeltaRia.Data;
    using WeltaRia.Log;
    using System;
    using System.Collections;
    using System.Collections.Generic;

    public partial class Convertor : IDisposable
    {
        /// <summary>
        /// Creates an AWindowGroup from a LineItemMaster object.
        /// </summary>
        /// <param name="oLIM">Line Item Master object.</param>
        /// <param name="oDA">Data Access object.</param>
        /// <param name="ScreensRequired">Specifies whether or not screens are required on this unit.</param>
        /// <param name="Context">The WindowGroupContexts to pass to the Window Group.</param>
        /// <param name="CheckPKUpdate">Indicates whether to check for a price key update while converting. The PriceKeyUpdateMessages are stored in UpdatePKMessages</param>
        /// <returns>The window group.</returns>
        public AWindowGroup ConvertLIMToWG ( clsLineItemMaster oLIM , IDataAccess oDA , bool ScreensRequired , WindowGroupContexts context , bool CheckPKUpdate , ref string PKUPdateMessage )
        {
            // Preferences and ForCopy are not set here, so this path checks price keys without a
            // preferences object and never as a copy.
            ConvertLIMToWGParams convertParams = new ConvertLIMToWGParams()
            {
                DataAccess = oDA ,
                ScreensRequired = ScreensRequired ,
                Context = context,
                CheckPKUpdate = CheckPKUpdate
            };
            AWindowGroup wg = ConvertLIMToWG( oLIM , convertParams );
            // The core overload writes its messages into convertParams, so they are read back
            // after the call.
            PKUPdateMessage = convertParams.PKUpdateMessages;
            return wg;
        }

        /// <summary>
        /// Creates an AWindowGroup from a LineItemMaster object.
        /// </summary>
        /// <param name="oLIM">Line Item Master object.</param>
        /// <param name="oDA">Data Access object.</param>
        /// <param name="ScreensRequired">Specifies whether or not screens are required on this unit.</param>
        /// <param name="CheckPKUpdates">Indicates whether to check for a price key update while converting. The PriceKeyUpdateMessages are stored in out parameter PKUpdateMessatges</param>
        /// <param name="PKUpdateMessages">Indicates whether to check for a price key update while converting. The PriceKeyUpdateMessages are stored in this parameter.</param>
        /// <param name="Prefs">Preferences object to use while checking for price key updates.</param>
        /// <returns>The new AWindowGroup.</returns>
        public AWindowGroup ConvertLIMToWG ( clsLineItemMaster oLIM , IDataAccess oDA , bool ScreensRequired , bool CheckPKUpdate , out string PKUpdateMessages , clsPreferencesList Prefs )
        {
            // Forwards with forCopy false.
            return ConvertLIMToWG( oLIM , oDA , ScreensRequired , CheckPKUpdate , out PKUpdateMessages , Prefs , false );
        }

        /// <summary>
        /// Creates an AWindowGroup from a LineItemMaster object.
        /// </summary>
        /// <param name="oLIM">Line Item Master object.</param>
        /// <param name="oDA">Data Access object.</param>
        /// <param name="ScreensRequired">Specifies whether or not screens are required on this unit.</param>
        /// <param name="CheckPKUpdates">Indicates whether to check for a price key update while converting. The PriceKeyUpdateMessages are stored in out parameter PKUpdateMessatges</param>
        /// <param name="PKUpdateMessages">Indicates whether to check for a price key update while converting. The PriceKeyUpdateMessages are stored in this parameter.</param>
        /// <param name="Prefs">Preferences object to use while checking for price key updates.</param>
        /// <param name="forCopy">Whether this unit will be used for a copy unit operation</param>
        /// <returns>The new AWindowGroup.</returns>
        public AWindowGroup ConvertLIMToWG ( clsLineItemMaster oLIM , IDataAccess oDA , bool ScreensRequired , bool CheckPKUpdate , out string PKUpdateMessages , clsPreferencesList Prefs, bool forCopy )
        {
            ConvertLIMToWGParams convertParams = new ConvertLIMToWGParams()
            {
                DataAccess = oDA ,
                ScreensRequired = ScreensRequired ,
                CheckPKUpdate = CheckPKUpdate ,
                Preferences = Prefs,
                ForCopy = forCopy
            };

            AWindowGroup wg = ConvertLIMToWG( oLIM , convertParams );
            PKUpdateMessages = convertParams.PKUpdateMessages;
            return wg;
        }

        /// <summary>
        /// Creates an AWindowGroup from a LineItemMaster object.
        /// </summary>
        /// <param name="oLIM">Line Item Master object.</param>
        /// <param name="convertParams">Parameters to use to convert a unit.</param>
        /// <returns>The new AWindowGroup.</returns>
        public AWindowGroup ConvertLIMToWG ( clsLineItemMaster oLIM , ConvertLIMToWGParams convertParams )
        {
            // Each trace is closed by EndDebugTrace on return. The counter exists only when a
            // performance log is attached.
            AddDebugTrace(oAppConfig, "Load Unit");
            ParadigmPerformance ppcPerf = null;
            if (this.ppl != null)
            {
                ppcPerf = this.ppl.AddCounter("Load Unit", "Loading unit into configurator");
                ppcPerf.Start();
            }

            AWindowGroup oWG = (AWindowGroup)this.GetWindowGroup();
            // Set before LoadSerialization so the flag is already in place while the configuration
            // loads.
            oWG.UpdatePKRunning = convertParams.CheckPKUpdate;
            oWG.CallConfiguratorOnQtyChange = oLIM.CallConfiguratorOnQtyChange;
            oWG.CanGenerateBOM = oLIM.GenerateBOM;
            oWG.ScreensRequired = convertParams.ScreensRequired;

            // A single line's own quantity is used. With zero or several lines, the master's
            // quantity applies.
            if ( oLIM.LineItemCount() == 1 )
            {
                oWG.Quantity = ( (clsLineItem)oLIM.LineItems[ 0 ] ).Quantity;
            }
            else
            {
                oWG.Quantity = oLIM.Quantity;
            }

            oWG.FromQuoteTemplate = oLIM.isFromQuoteTemplate;
            oWG.CommentRoomField = oLIM.Room;

            // When doing the conversion of Shipping Budget Estimates, quotes, or orders from the backend system
            //   get the client stock unit ID from the unit if there is one
            if ( !this.m_NoClientStockUnits )
            {
                oWG.ClientStockUnitID = oLIM.ClientSKUID;
            }

            // The count check comes first so an empty list is never indexed. The reason is taken
            // from the first line only.
            if ( oLIM.LineItemCount() > 0
  && ((clsLineItem)oLIM.LineItems[ 0 ]).POLineItem != null )
            {
                oWG.RapidResponseReasonID = ( (clsLineItem)oLIM.LineItems[ 0 ] ).POLineItem.RapidResponseReasonID;
            }

            oWG.NeedsExtraServerProcessing = oLIM.NeedsExtraServerProcessing;

            oWG.ShortDescription = oLIM.Description;

            // An empty or null description XML leaves BrokenOutDescriptions as the new group
            // created it.
            if ( oLIM.DescriptionXML != null && oLIM.DescriptionXML.Length > 0 )
            {
                oWG.BrokenOutDescriptions = clsBrokenOutDescriptionHelper.LoadSerialization( oLIM.DescriptionXML );
            }

            oWG.LineItemMasterID = oLIM.LineItemMasterID;

            oWG.Context = convertParams.Context;

            // Only ConvertToNewUnit asks SmartClone for the detailed copy. Every other context
            // passes false for all three flags.
            bool detailed = oWG.Context == WindowGroupContexts.ConvertToNewUnit;
            oWG.ChildLineItemMasters = oLIM.LineItemMasters.SmartClone( detailed, detailed, detailed );

            // The fix-up path rebuilds the configuration DOM and passes an extra true to
            // LoadSerialization. Either branch overwrites any earlier messages in convertParams.
            if ( oLIM.NeedFixUnitConfig == true )
            {
                convertParams.PKUpdateMessages = oWG.LoadSerialization( oLIM.GetUnitConfigurationDOM( ( convertParams.Context == WindowGroupContexts.ConvertToNewUnit ) ) , convertParams.CheckPKUpdate , false , convertParams.Preferences , true );
            }
            else
            {
                convertParams.PKUpdateMessages = oWG.LoadSerialization( oLIM.UnitConfiguration , convertParams.CheckPKUpdate , false , convertParams.Preferences );
            }

            ///--- Copy line item data over to the mullwindowgroups
            foreach ( clsLineItem oLI in oLIM.LineItems )
            {
                AMullWindowGroup oMWG = oWG.FindWindowGrouping( oLI.LineItemID, oLI.OriginalLineItemID );
                // The group flag is sticky: any line with the flag turns it on for good, including
                // lines that match no mull window group.
                if ( !oWG.OnceSpecialOrderApproved )
                {
                    oWG.OnceSpecialOrderApproved = oLI.OnceSpecialOrderApproved;
                }
                if ( oMWG != null )
                {
                    oMWG.CommonDLL.SpecialOrderStatusID = oLI.SpecialOrderStatusID;
                    oMWG.CommonDLL.PKNotes = oLI.PKNotes;
                    if ( oLI.POLineItem != null )
                    {
                        oMWG.CommonDLL.RapidResponse = oLI.POLineItem.RapidResponse;
                        oMWG.CommonDLL.RapidResponseReasonId = oLI.POLineItem.RapidResponseReasonID;
                    }

                    // LOAD SERVICE CHARGE INFO
                    oMWG.CommonDLL.CanHaveServiceCharge = oLI.CanHaveServiceCharge;
                    oMWG.CommonDLL.ServiceCharge = oLI.ServiceCharge;

                    // Load additional flags
                    oMWG.CommonDLL.CustomProcessComplete = oLI.SpecialOrderProcessComplete;
                    oMWG.CommonDLL.CustomProcessApproved = oLI.SpecialOrderApproval;

                    // Client Stock Unit Support
                    if ( !this.m_NoClientStockUnits )
                    {
                        oMWG.CommonDLL.ClientStockUnitID = oLI.ClientSKUID;
                    }

                    oMWG.CommonDLL.PKGeneratedLineID = oLI.PKGeneratedLineID;

                    // Backend Shipping Branch Support
                    oMWG.CommonDLL.ManufacturingBranchName = convertParams.DataAccess.GetShippingBranchName( oLI.ManufacturingBranchID );
                    oMWG.CommonDLL.ShippingBranchName = convertParams.DataAccess.GetShippingBranchName( oLI.ShippingBranchID );

                    // Extended Custom Approval 
                    if (!oMWG.OnceSpecialOrderApproved)
                    {
                        oMWG.OnceSpecialOrderApproved = oLI.OnceSpecialOrderApproved;
                    }

                    oMWG.CommonDLL.CustomProcess = oLI.SpecialOrderUnit;
                    oMWG.CommonDLL.CurrentCPDealerPrice = oLI.DealerPrice;
                    oMWG.CommonDLL.CurrentCPDealerPriceOverride = oLI.OverrideDealerPrice;
                    oMWG.CommonDLL.CustomProcessComment = oLI.SpecialOrderChangesDocument;

                    oMWG.CommonDLL.CustomerTaxable = oLI.CustomerIsTaxable;
                    oMWG.CommonDLL.DealerTaxable = oLI.DealerIsTaxable;
                    oMWG.CommonDLL.CustomerTaxableLocked = oLI.CustomerTaxableLocked;
                    oMWG.CommonDLL.DealerTaxableLocked = oLI.DealerTaxableLocked;
                    oMWG.CommonDLL.Commissionable = oLI.Commissionable;

                    //Populate dates
                    if ( oMWG.StartQuoteDate != DateTime.MinValue )
                    {
                        DateTime dStartQuoteDate = oMWG.StartQuoteDate;
                        DateTime dStartOrderDate = oMWG.StartOrderDate;
                        DateTime dStartShipDate = oMWG.StartShipDate;

                        DateTime dStopQuoteDate = oMWG.StopQuoteDate;
                        DateTime dStopOrderDate = oMWG.StopOrderDate;
                        DateTime dStopShipDate = oMWG.StopShipDate;

                        if ( ( dStartQuoteDate != DateTime.MinValue && oLI.StartQuoteDate == DateTime.MinValue ) || oLI.StartQuoteDate < dStartQuoteDate )
                        {
                            oLI.StartQuoteDate = dStartQuoteDate;
                        }
                        if ( ( dStartOrderDate != DateTime.MinValue && oLI.StartOrderDate == DateTime.MinValue ) || oLI.StartOrderDate < dStartOrderDate )
                        {
                            oLI.StartOrderDate = dStartOrderDate;
                        }
                        if ( ( dStartShipDate != DateTime.MinValue && oLI.StartShipDate == DateTime.MinValue ) || oLI.StartShipDate < dStartShipDate )
                        {
                            oLI.StartShipDate = dStartShipDate;
                        }

                        // A line stop date is copied from the group when the group has one and
                        // the line has none or a later one.
                        if ( ( dStopQuoteDate != DateTime.MinValue && oLI.StopQuoteDate > dStopQuoteDate ) ||
                            ( oLI.StopQuoteDate == DateTime.MinValue && dStopQuoteDate != DateTime.MinValue ) )
                        {
                            oLI.StopQuoteDate = dStopQuoteDate;
                        }
                        if ( ( dStopOrderDate != DateTime.MinValue && oLI.StopOrderDate > dStopOrderDate ) ||
                            ( oLI.StopOrderDate == DateTime.MinValue && dStopOrderDate != DateTime.MinValue ) )
                        {
                            oLI.StopOrderDate = dStopOrderDate;
                        }
                        if ( ( dStopShipDate != DateTime.MinValue && oLI.StopShipDate > dStopShipDate ) ||
                            ( oLI.StopShipDate == DateTime.MinValue && dStopShipDate != DateTime.MinValue ) )
                        {
                            oLI.StopShipDate = dStopShipDate;
                        }
                    }
                    else
                    {
                        oLI.StartQuoteDate = DateTime.MinValue;
                        oLI.StartOrderDate = DateTime.MinValue;
                        oLI.StartShipDate = DateTime.MinValue;

                        oLI.StopQuoteDate = DateTime.MinValue;
                        oLI.StopOrderDate = DateTime.MinValue;
                        oLI.StopShipDate = DateTime.MinValue;
                    }

                    oMWG.IsManagedAccessory                         = oLI.IsManagedAccessory;
                    oMWG.ManagedAccessoryCode                       = oLI.ManagedAccessoryCode;

                    oMWG.CommonDLL.ManagedAccessoryCodeList = oLI.ManagedAccessoryCodeList;
                    oMWG.CommonDLL.ManagedAccessoryInformationList = oLI.ManagedAccessoryInformationList;        // Need line item information not character sequence

                    oMWG.CommonDLL.IsManagedAccessory = oLI.IsManagedAccessory;
                    // The direct casts require ExtraFields to hold a string or null at entries 3
                    // and 4. Any other type throws.
                    oMWG.CommonDLL.LineItemExtraField3 = (string)oLI.ExtraFields[3];
                    oMWG.CommonDLL.LineItemExtraField4 = (string)oLI.ExtraFields[4];

                    // Custom Color Support
                    oMWG.NeedsCustomColor = oLI.NeedsCustomColor;
                    oMWG.CustomColorType = oLI.CustomColorType;
                    oMWG.CommonDLL.CustomColorType = oLI.CustomColorType;
                    oMWG.CommonDLL.NeedsCustomColor = oLI.NeedsCustomColor;

                    oMWG.CommonDLL.Tax3 = Convert.ToSingle( oLI.Tax3 );
                    oMWG.CommonDLL.Tax4 = Convert.ToSingle( oLI.Tax4 );
                    // Every line gets the same markup date, taken from the converter rather than
                    // from the line.
                    oMWG.CommonDLL.MarkupDate = m_dtMarkupDate;
                    oMWG.CommonDLL.CommentRoomField = oLI.Room;
                    // Always cleared on load, so only later changes count as edits.
                    oMWG.CommonDLL.CommentRoomFieldEdited = false;
                    //Needed because of Original Unit Description
                    oMWG.CommonDLL.ShortDescription = oLI.Description;
                    oMWG.CommonDLL.Installable = oLI.Installable;
                    oMWG.CommonDLL.InstallationCharge = oLI.InstallationCharge;
                    oMWG.CommonDLL.IsScreen = oLI.IsScreen;
                    oMWG.CommonDLL.IsDoor = oLI.IsDoor;
                    oMWG.CommonDLL.IsRemake = oLI.IsRemake;
                    oMWG.CommonDLL.OriginalOrderNumber = oLI.OriginalOrderNumber;
                    // Custom Setup Charge Support
                    oMWG.CommonDLL.HasPKCustomSetupCharge = oLI.HasPKCustomSetupCharge;
                    // The setup charge name comes from application configuration, not the line, so
                    // all lines share it.
                    oMWG.CommonDLL.PKCustomSetupChargeName = oAppConfig.PKCustomSetupChargeName;

                    // Old Backend Warranty Support
                    oMWG.CommonDLL.WarrantiesAssigned = ( oLI.Warranties == null ) ? null : oLI.Warranties.Clone();

                    // SpecialOrder Support
                    if ( oLI.SpecialOrderUnit )
                    {
                        // The BOM and custom unit type are restored only for special-order units.
                        // Other units keep what LoadSerialization produced.
                        oMWG.CommonDLL.SpecialOrderBOM = oLI.SpecialOrderBOM;

                        //Restore Custom Unit Type
                        SyncCustomUnitType( oMWG , oLI.ExtraData );
                    }

                    oMWG.CommonDLL.Cancelled = oLI.Canceled;
                    oMWG.CommonDLL.PKPreFinished = oLI.PKPreFinished;
                    oMWG.CommonDLL.PricingComplete = oLI.PricingComplete;

                    // Persist extended install warranty
                    oMWG.CommonDLL.PKExtendedInstallWarranty = oLI.PKExtendedInstallWarranty;

                    oMWG.CommonDLL.SentToBackendSystem = oLI.SentToBackendSystem;

                    // Shared Custom Application Data
                    oMWG.CommonDLL.SharedCustomAppData = oLI.ExtraDataClass.SharedCustomAppData;

                    // Set the flag from the ForCopy property so custom code receives it.
                    oMWG.CommonDLL.ForCopy = convertParams.ForCopy;

                    // Child lines are set only for matched lines and for unmatched lines numbered
                    // 0. Other unmatched lines are handled in the second pass.
                    SetChildLineItems( oWG , oLI , convertParams.ForCopy );
                }
                else if ( oLI.Number == 0 )
                {
                    SetChildLineItems( oWG , oLI , convertParams.ForCopy );
                }
            }

            // Runs after all line data is copied and before children are loaded in the second
            // pass.
            FillSpecialUnitDrawing( oLIM , oWG );

            // Add additional lines from LineItemMaster that aren't attached to a matching window, and therefore aren't required to be with the unit.
            foreach ( clsLineItem oLI in oLIM.LineItems )
            {
                // Uses the same matching as the first pass. Matched and number-0 lines load their
                // children; every other line is kept as an original additional line in common
                // form.
                AMullWindowGroup oMWG = oWG.FindWindowGrouping( oLI.LineItemID, oLI.OriginalLineItemID );
                if ( oMWG != null )
                {
                    LoadChildren( oWG , oMWG , oLI , convertParams.ForCopy );
                }
                else if ( oLI.Number == 0 )
                {
                    LoadChildren( oWG, oLI, convertParams.ForCopy );
                }
                else
                {
                    oWG.AdditionalLinesOriginal.Add( ConvertLIToCommon( oLI, convertParams.ForCopy ) );
                }
            }

            // Recalculated last, once all line data and children are in place.
            oWG.CalcMullWindowGroups( true );

            if ( ppcPerf != null )
            {
                ppcPerf.Stop();
            }
            EndDebugTrace(oAppConfig);
            return oWG;
        }

        /// <summary>
        /// Converts a LineItemMaster into a Room.
        /// </summary>
        /// <param name="oLIM">The LineItemMaster.</param>
        /// <param name="oDA">The data access object.</param>
        /// <param name="ScreensRequired">Specifies if screens are required.</param>
        /// <returns>The new Room unit.</returns>
        public ARoom ConvertLIMToRoom(clsLineItemMaster oLIM , IDataAccess oDA , bool ScreensRequired)
        {
            string PKUpdateMessages;
            return ConvertLIMToRoom( oLIM , oDA , ScreensRequired , false , out PKUpdateMessages , null );
        }

        /// <summary>
        /// Converts a LineItemMaster into a Room.
        /// </summary>
        /// <param name="oLIM">The LineItemMaster.</param>
        /// <param name="oDA">The data access object.</param>
        /// <param name="ScreensRequired">Specifies if screens are required.</param>
        /// <param name="CheckPKUpdates">Whether to run price keys updates.</param>
        /// <param name="PKUpdateMessages">The price key update messages.</param>
        /// <param name="Prefs">The preferences object to use while checking for price key updates.</param>
        /// <returns>The new Room unit.</returns>
        public ARoom ConvertLIMToRoom(clsLineItemMaster oLIM , IDataAccess oDA , bool ScreensRequired , bool CheckPKUpdate , out string PKUpdateMessages , clsPreferencesList Prefs)
        {
            AddDebugTrace(oAppConfig, "Load Room Unit");
            ParadigmPerformance ppcPerf = null;
            if (this.ppl != null)
            {
                ppcPerf = this.ppl.AddCounter("Load Room Unit", "Loading room unit into configurator");
                ppcPerf.Start();
            }

            // Rooms come from the data access object, while window groups come from this
            // converter.
            ARoom oRoom = (ARoom)oDA.GetRoom();

            oRoom.CallConfiguratorOnQtyChange = oLIM.CallConfiguratorOnQtyChange;
            oRoom.CanGenerateBOM = oLIM.GenerateBOM;
            oRoom.ScreensRequired = ScreensRequired;

            if ( oLIM.LineItemCount() == 1 )
            {
                oRoom.Quantity = ( (clsLineItem)oLIM.LineItems[ 0 ] ).Quantity;
            }
            else
            {
                oRoom.Quantity = oLIM.Quantity;
            }

            oRoom.FromQuoteTemplate = oLIM.isFromQuoteTemplate;
            oRoom.CommentRoomField = oLIM.Room;

            if ( oLIM.LineItemCount() > 0
  && ((clsLineItem)oLIM.LineItems[ 0 ]).POLineItem != null )
            {
                oRoom.RapidResponseReasonID = ( (clsLineItem)oLIM.LineItems[ 0 ] ).POLineItem.RapidResponseReasonID;
            }
            
            oRoom.Quote = this.m_oQuote;
            oRoom.NeedsExtraServerProcessing = oLIM.NeedsExtraServerProcessing;

            oRoom.ShortDescription = oLIM.Description;

            if ( oLIM.DescriptionXML != null && oLIM.DescriptionXML.Length > 0 )
            {
                oRoom.BrokenOutDescriptions = clsBrokenOutDescriptionHelper.LoadSerialization( oLIM.DescriptionXML );
            }

            // Loaded last, after all properties are set. Unlike window groups, there is no fix-up
            // path, context, or per-line data copy.
            PKUpdateMessages = oRoom.LoadSerialization( oLIM.UnitConfiguration , CheckPKUpdate , Prefs );

            if ( ppcPerf != null )
            {
                ppcPerf.Stop();
            }
            EndDebugTrace(oAppConfig);
            return oRoom;
        }

        /// <summary>
        /// Translates a window group descriptions. Uses default language ID set in serializer.
        /// </summary>
        /// <param name="lineItemMaster">The line item master object.</param>
        /// <param name="windowGroup">The window group.</param>
        /// <returns>True if the translation was successful.</returns>
        public bool TranslateLineDescriptions( clsLineItemMaster lineItemMaster , AWindowGroup windowGroup )
        {
            bool ret = false;

            // Are the break out descriptions getting rebuilt here even only when converting unit on the frontend?
            //   (probably ok since anytime these are built it should be based on current part numbers and descriptions?)
            // Descriptions will be translated for new languages added after unit has been created
            windowGroup.DrawMe();
            windowGroup.GenerateExtraLines();
            windowGroup.GenerateDescription();

            lineItemMaster.Description = windowGroup.ShortDescription;
            lineItemMaster.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization( windowGroup.BrokenOutDescriptions , true );

            // Records the culture the descriptions were just built in.
            lineItemMaster.PKCultureID = System.Globalization.CultureInfo.CurrentCulture.LCID;
            // 2013449 Correct Culture ID not saved for slab in retrieved quotes
            AMullWindowGroup oMWG;
            // Once set, isSlab is never reset, so every later line in the loop is also translated
            // as a slab, even lines that matched a group.
            bool isSlab = false;
            foreach ( clsLineItem line in lineItemMaster.LineItems )
            {
                oMWG = windowGroup.FindWindowGrouping( line.LineItemID, line.OriginalLineItemID );
                // When Unit is converted (ProductUpdateCommand) from an older version, the LineItemID will not match so we need to fall back. 
                if ( oMWG == null && line.LineLevel == 0 )
                {
                    // A top-level line with no matching group falls back to the first mull window
                    // group. This throws if the group has none. Unmatched lines below level 0 pass
                    // a null group to GetLineItemTranslation.
                    oMWG = windowGroup.mullWindowGroups[ 0 ];
                    isSlab = true;
                }

                GetLineItemTranslation( line , oMWG ,isSlab);
            }

            // Always true when reached. Failures surface only as exceptions.
            ret = true;
            return ret;
        }

        /// <summary>
        /// Applies a new quantity to a line item and all of its child line items.
        /// </summary>
        /// <param name="oli2">The line item.</param>
        /// <param name="NewQuantity">The new quantity.</param>
        public static void ApplyQuantity( clsLineItem oli2 , float NewQuantity )
        {
            if ( oli2.ConfiguratorType == ConfiguratorTypes.None )
            {
                if ( oli2.IsPKGenerated )
                {
                    // PK-generated lines hold a per-unit quantity, so they are scaled: 2 per unit
                    // at quantity 3 becomes 6. Other lines take the new quantity as is. Scaling
                    // does not undo itself: calling twice with 3 turns 2 into 18.
                    oli2.Quantity = oli2.Quantity * NewQuantity;
                }
                else
                {
                    oli2.Quantity = NewQuantity;
                }
            }

            // Children are always visited and get the same NewQuantity, not the parent's result,
            // even when the parent was skipped for having a configurator type.
            foreach ( clsLineItem childLine in oli2.LineItems )
            {
                ApplyQuantity( childLine , NewQuantity );
            }
        }

        /// <summary>
        /// The log used for verbose debugging.
        /// </summary>
        public LogUtility CallerVerboseDebugLog { get; set; }

        /// <summary>
        /// A value indicating whether or not verbose debugging should be called.
        /// </summary>
        public bool VerboseDebugging { get; set; }

        private StopTypeEnum GetStopType( ARoom oRoom )
        {
            // An empty wall list yields None.
            StopTypeEnum nStopType = StopTypeEnum.None;

            foreach ( AWindowGroup oWG in oRoom.Walls )
            {
                nStopType = CommonFunctions.GetStricterStopType( nStopType , oWG.GetStopType() );
                // Scanning stops once a wall reports Critical.
                if ( nStopType == StopTypeEnum.Critical )
                {
                    break;
                }
            }

            return nStopType;
        }

        private void GenerateAdditionalRoomDrawings(ARoom oRoom , clsLineItemMaster oLIM , Dictionary<Guid , MullWindowGroupList> oMWGLLookup)
        {
            LineItemDrawing oNewLID = null;
            MullWindowGroupList oMWGL = null;
            string psPrimes;
            int check;

            //A room's drawings are the same drawings available to the first window group, so just use those section definitions.
            DrawingSectionList oDSL = oRoom.LibraryObject.GetAvailableRoomDrawings(oRoom);

            // BC'ed drawings shouldn't be saved
            oDSL = GetAndValidateAdditionalDrawingsToSave(oDSL);

            if ( oDSL != null && oDSL.Count > 0 )
            {
                DrawingSection primeOnLine = oDSL.FindPrimaryOnLine();
                if ( primeOnLine == null )
                {
                    // Falls back to section 0 when no section is marked primary on the line.
                    primeOnLine = oDSL.FindZero();
                }

                //Add the top level drawings to the line items.
                foreach ( DrawingSection oDS in oDSL )
                {
                    oNewLID = new LineItemDrawing();
                    oNewLID.Name = oDS.DisplayName;
                    oNewLID.DrawingSection = oDS.DrawMeNumber;
                    oNewLID.Primary = ( oDS == primeOnLine ); //By default, convert the drawing on the line into a primary drawing.
                    oNewLID.Windows = oDS.WindowDisplayString;

                    // Section 0 reuses the master's stored drawing and hash instead of
                    // regenerating them.
                    if ( oDS.DrawMeNumber == 0 )
                    {
                        oNewLID.SerializedDrawingPrimes = oLIM.SerializedDrawingPrimes;
                        oNewLID.UnitDrawingHashCheckDigit = oLIM.UnitDrawingHashCheckDigit;
                        oNewLID.UnitDrawingHashCode = oLIM.UnitDrawingHashCode;
                    }
                    else
                    {
                        //Get a serialized copy of the primes of just the top level drawings.
                        psPrimes = DorroTo.RenderControl.Primes.PrimeConverter.ConvertPrimeToString( oRoom.GetPrimeContainers( oDS , true , false ) );
                        oNewLID.SerializedDrawingPrimes = DorroTo.RenderControl.Primes.PrimeConverter.ConvertStringToMemoryStream( psPrimes );
                        oNewLID.UnitDrawingHashCode = DorroTo.RenderControl.Primes.DrawingHashing.GetHashCodeForDrawing( psPrimes , out check , m_eHashProvider );
                        oNewLID.UnitDrawingHashCheckDigit = check;
                    }
                    oLIM.AdditionalDrawings.Add( oNewLID );
                }

                //Now copy the properties from the top level drawing.
                foreach ( LineItemDrawing oLID in oLIM.AdditionalDrawings )
                {
                    // Only the first primary drawing counts. If it is section 0, the master keeps
                    // its own drawing, which that entry was copied from. With no primary, the
                    // master is unchanged.
                    if ( oLID.Primary )
                    {
                        if ( oLID.DrawingSection == 0 )
                        {
                            break;
                        }
                        oLIM.SerializedDrawingPrimes = oLID.SerializedDrawingPrimes;
                        oLIM.UnitDrawingHashCheckDigit = oLID.UnitDrawingHashCheckDigit;
                        oLIM.UnitDrawingHashCode = oLID.UnitDrawingHashCode;
                        break;
                    }
                }
            }

            //Now, each LIM line level is supposed to correspond to its respective MWG lines. We will now add the corresponding available drawings to each child line.
            LineItemList oLIL = new LineItemList( oLIM.LineItems );
            foreach ( AWindowGroup oWG in oRoom.Walls )
            {
                oDSL = oWG.GetAvailableDrawings();

                // BC'd drawings shouldn't be saved
                oDSL = GetAndValidateAdditionalDrawingsToSave(oDSL);

                if ( oDSL != null && oDSL.Count > 0 )
                {
                    DrawingSection primeOnLine = oDSL.FindPrimaryOnLine();
                    if ( primeOnLine == null )
                    {
                        primeOnLine = oDSL.FindZero();
                    }

                    //Get the Alt MWGs that correspond to this wall group.
                    oMWGL = oMWGLLookup[ oWG.ID ];

                    foreach ( AMullWindowGroup oMWG in oMWGL )
                    {
                        clsLineItem oLI = FindLineByID( oLIL , oMWG.ID );
                        if ( oLI != null )
                        {
                            //Generate all additional drawings for the room.
                            foreach ( DrawingSection oDS in oDSL )
                            {
                                oNewLID = new LineItemDrawing();
                                oNewLID.Name = oDS.DisplayName;
                                oNewLID.DrawingSection = oDS.DrawMeNumber;
                                oNewLID.Primary = ( oDS == primeOnLine ); //By default, make the drawing corresponding to what's on the line a primary drawing.
                                oNewLID.Windows = oDS.WindowDisplayString;

                                if ( oNewLID.DrawingSection == 0 )
                                {
                                    //Block out the twelfs and statics, just copy the drawing and quantity.
                                    oNewLID.SerializedDrawingPrimes = oLI.SerializedDrawingPrimes;
                                    oNewLID.UnitDrawingHashCheckDigit = oLI.UnitDrawingHashCheckDigit;
                                    oNewLID.UnitDrawingHashCode = oLI.UnitDrawingHashCode;
                                }
                                else
                                {
                                    //Get a serialized copy of the primes of all the prime containers.
                                    // We are using an override to the wall, for drawing the BC wall group, and
                                    // using the overrided wall object for both calls
                                    oWG.DrawMe( oDS );
                                    psPrimes = DorroTo.RenderControl.Primes.PrimeConverter.ConvertPrimeToString( oMWG.GetPrimeContainers( oDS ) );
                                    oNewLID.SerializedDrawingPrimes = DorroTo.RenderControl.Primes.PrimeConverter.ConvertStringToMemoryStream( psPrimes );
                                    oNewLID.UnitDrawingHashCode = DorroTo.RenderControl.Primes.DrawingHashing.GetHashCodeForDrawing( psPrimes , out check , m_eHashProvider );
                                    oNewLID.UnitDrawingHashCheckDigit = check;
                                }

                                oLI.AdditionalDrawings.Add( oNewLID );
                            }

                            foreach ( LineItemDrawing oLID in oLI.AdditionalDrawings )
                            {
                                if ( oLID.Primary )
                                {
                                    if ( oLID.DrawingSection == 0 )
                                    {
                                        break;
                                    }
                                    oLI.SerializedDrawingPrimes = oLID.SerializedDrawingPrimes;
                                    oLI.UnitDrawingHashCheckDigit = oLID.UnitDrawingHashCheckDigit;
                                    oLI.UnitDrawingHashCode = oLID.UnitDrawingHashCode;
                                    break;
                                }
                            }

                        }
                    }
                }
            }
        }

        private void GenerateAdditionalDrawings(AWindowGroup oWG , clsLineItemMaster oLIM)
        {
            DrawingSectionList oDSL = oWG.GetAvailableDrawings();

            oDSL = GetAndValidateAdditionalDrawingsToSave(oDSL);

            // With no drawings to save, the master and its lines are left untouched.
            if ( oDSL == null || oDSL.Count == 0 )
            {
                return;
            }

            int check;
            string psPrimes;
            ArrayList oPCL;
            LineItemDrawing oNewLID;
            // Sized to the group count as a capacity hint only.
            List<clsLineItem> oLIL = new List<clsLineItem>( oWG.mullWindowGroups.Count );
            bool first = true;

            //First, generate the drawings for the top level window group.
            foreach ( DrawingSection oDS in oDSL )
            {
                oNewLID = new LineItemDrawing();
                oNewLID.Name = oDS.DisplayName;
                oNewLID.DrawingSection = oDS.DrawMeNumber;
                oNewLID.Windows = oDS.WindowDisplayString;

                if ( oDS.DrawMeNumber == 0 )
                {
                    //Block out the twelfs and statics, just copy the drawing and quantity.
                    oNewLID.SerializedDrawingPrimes = oLIM.SerializedDrawingPrimes;
                    oNewLID.UnitDrawingHashCheckDigit = oLIM.UnitDrawingHashCheckDigit;
                    oNewLID.UnitDrawingHashCode = oLIM.UnitDrawingHashCode;
                }
                else
                {
                    //Get a serialized copy of the primes of all the prime containers.
                    psPrimes = DorroTo.RenderControl.Primes.PrimeConverter.ConvertPrimeToString( oWG.GetPrimeContainers( oDS ) );
                    oNewLID.SerializedDrawingPrimes = DorroTo.RenderControl.Primes.PrimeConverter.ConvertStringToMemoryStream( psPrimes );
                    oNewLID.UnitDrawingHashCode = DorroTo.RenderControl.Primes.DrawingHashing.GetHashCodeForDrawing( psPrimes , out check , m_eHashProvider );
                    oNewLID.UnitDrawingHashCheckDigit = check;
                }

                //Add the window group drawings to the line item master.
                oLIM.AdditionalDrawings.Add( oNewLID );

                //Add the same drawing to the matching line item, if there is one.
                foreach ( clsLineItem oLI in oLIM.LineItems )
                {
                    // Only the first line whose ID equals the group's ID gets a copy. The copy
                    // keeps the master's entry separate from the line's.
                    if ( oLI.LineItemID == oWG.ID )
                    {
                        oLI.AdditionalDrawings.Add( new LineItemDrawing( oNewLID ) );
                        if ( first )
                        {
                            oLIL.Add( oLI );
                        }
                        break;
                    }
                }

                //Add all matching drawings to the mullwindowgroups within this window group.
                foreach ( AMullWindowGroup oMWG in oWG.mullWindowGroups )
                {
                    // A fresh list is built from the master's lines for every group.
                    clsLineItem oLI = FindLineByID( new LineItemList( oLIM.LineItems ) , oMWG.ID );
                    if ( oLI != null )
                    {
                        oNewLID = new LineItemDrawing();
                        oNewLID.Name = oDS.DisplayName;
                        oNewLID.DrawingSection = oDS.DrawMeNumber;
                        oNewLID.Windows = oDS.WindowDisplayString;

                        if ( oDS.DrawMeNumber == 0 )
                        {
                            //Block out the twelfs and statics, just copy the drawing and quantity.
                            oNewLID.SerializedDrawingPrimes = oLI.SerializedDrawingPrimes;
                            oNewLID.UnitDrawingHashCheckDigit = oLI.UnitDrawingHashCheckDigit;
                            oNewLID.UnitDrawingHashCode = oLI.UnitDrawingHashCode;
                        }
                        else
                        {
                            //Get a serialized copy of the primes of all the prime containers.
                            oPCL = oMWG.GetPrimeContainers( oDS );
                            foreach ( DorroTo.RenderControl.Primes.PrimeContainer oPC in oPCL )
                            {
                                // The group's rotation is applied to each container before
                                // serializing, so the stored drawing and its hash reflect the
                                // rotated view.
                                oPC.RotationAngle = oWG.RotationAngle;
                            }
                            psPrimes = DorroTo.RenderControl.Primes.PrimeConverter.ConvertPrimeToString( oPCL );
                            oNewLID.SerializedDrawingPrimes = DorroTo.RenderControl.Primes.PrimeConverter.ConvertStringToMemoryStream( psPrimes );
                            oNewLID.UnitDrawingHashCode = DorroTo.RenderControl.Primes.DrawingHashing.GetHashCodeForDrawing( psPrimes , out check , m_eHashProvider );
                            oNewLID.UnitDrawingHashCheckDigit = check;
                        }

                        oLI.AdditionalDrawings.Add( oNewLID );
                        // Lines are collected only while handling the first section, so each
                        // matching line appears once in oLIL rather than once per section.
                        if ( first )
                        {
                            oLIL.Add( oLI );
                        }
                    }
                }
                first = false;
            }

            //Now copy the properties from the primary drawing.
            DrawingSection oPrimeOnLine = oDSL.FindPrimaryOnLine();
            if ( oPrimeOnLine == null )
            {
                oPrimeOnLine = oDSL.FindZero();
            }

            if ( oPrimeOnLine != null )
            {
                // The index in oDSL is reused on oLIM.AdditionalDrawings and on each collected
                // line's AdditionalDrawings. One drawing was appended to each per section in oDSL
                // order, so the indexes line up only if those lists were empty before this call.
                int i = oDSL.IndexOf( oPrimeOnLine );
                oNewLID = oLIM.AdditionalDrawings[ i ];
                oNewLID.Primary = true;
                // A section-0 primary is flagged, but the master keeps its own drawing, which that
                // entry already copies.
                if ( oPrimeOnLine.DrawMeNumber != 0 )
                {
                    oLIM.SerializedDrawingPrimes = oNewLID.SerializedDrawingPrimes;
                    oLIM.UnitDrawingHashCheckDigit = oNewLID.UnitDrawingHashCheckDigit;
                    oLIM.UnitDrawingHashCode = oNewLID.UnitDrawingHashCode;
                }
                // Each collected line gets the same primary index and the same section-0 rule as
                // the master.
                foreach ( clsLineItem oLI in oLIL )
                {
                    oNewLID = oLI.AdditionalDrawings[ i ];
                    oNewLID.Primary = true;
                    if ( oPrimeOnLine.DrawMeNumber != 0 )
                    {
                        oLI.SerializedDrawingPrimes = oNewLID.SerializedDrawingPrimes;
                        oLI.UnitDrawingHashCheckDigit = oNewLID.UnitDrawingHashCheckDigit;
                        oLI.UnitDrawingHashCode = oNewLID.UnitDrawingHashCode;
                    }
                }
            }

        }
    }
}
