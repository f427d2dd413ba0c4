using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA;
namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Classes to interact with the Quotation collections 
	/// (clsQuotation)
	/// </summary>
	public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
	{
        /// <summary>
        /// LoadSerialization based on serialized text
        /// </summary>
        /// <param name="serialization">Serialized text (XML)</param>
        public void LoadSerialization(string serialization)
        {
            // The text must be a well-formed XML document. Loading is delegated to the root
            // element overload.
            XmlDocument serializationdoc = new XmlDocument();
            serializationdoc.LoadXml(serialization);
            LoadSerialization(serializationdoc.DocumentElement);
        }

		#region Special Order Line Item Data

        /// <summary>
        /// The PO Line Item Data that was retrieved from POSystem.
        /// </summary>
        [DealerXMLExport(false, false, true, "PO Line Item Data")]
		public clsPOLineItem POLineItem
		{
			get
			{
				return m_oPOLineItem;
			}
			set
			{
				m_oPOLineItem = value;
			}
        }

        /// <summary>
        ///     Special order changes that the user has decided not to approve
        ///     from modifying.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string SpecialOrderChangesNotApproved
        {
            get
            {
                return this.sSpecialOrderChangesNotApproved;
            }

            set
            {
                this.sSpecialOrderChangesNotApproved = value;
            }
        }

        /// <summary>
        /// The extra data for line item, that can be edited by script
        /// </summary>
        [DealerXMLExport(false, true, true, "Extra Data")]
        public ExtraData ExtraDataClass
        {
            get
            {
                // Extra data is parsed lazily from the compressed ExtraData string on first
                // access. Once it is loaded, later changes to the raw string reach this object
                // only through the ExtraData setter.
                if (!this.extraDataClass.IsLoaded)
                    this.extraDataClass = new ExtraData(this.ExtraData);

                return this.extraDataClass;
            }
            set
            {
                this.extraDataClass = value;
            }
        }



        public bool ExtraDataClassIsLoaded
        {
            get
            {
                return this.extraDataClass.IsLoaded;
            }
        }

        /// <summary>
        /// Whether the Special Order drawing has been set.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool SpecialUnitDrawingSet
        {
            get
            {
                return this.bSpecialUnitDrawingSet;
            }
            set
            {
                this.bSpecialUnitDrawingSet = value;
            }
        }

        /// <summary>
        /// The canceled status of the line item.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public CanceledStatus Canceled
        {
            get
            {
                return this.canceled;
            }
            set
            {
                this.canceled = value;
            }
        }

        /// <summary>
        /// The vendor independent canceled status of the line item.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public CanceledStatus VendorIndependentCanceled
        {
            get
            {
                return this.m_eVendorIndependentCanceled;
            }
            set
            {
                this.m_eVendorIndependentCanceled = value;
            }
        }

        /// <summary>
        /// The document describing the Special Order changes.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string SpecialOrderChangesDocument
        {
            get
            {
                return this.sSpecialOrderChangesDocument;
            }
            set
            {
                this.sSpecialOrderChangesDocument = value;
            }
        }

        /// <summary>
        /// Internal notes about the Special Order changes.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string SpecialOrderChangesInternalNotes { get; set; }

        /// <summary>
        ///     If recursive is set to true, this will be true for only 
        ///     Special Order line items that have no standard child treetypes,
        ///     otherwise this will be false.
        ///     If recursive is set to false, this will be true for only Special
        ///     Order line items.
        /// </summary>
        public bool IsSpecialOrderUnit( bool recursive )
        {
            // A non-special-order item returns false at once, whatever the recursive flag is.
            if ( !this.SpecialOrderUnit)
            {
                return false;
            }

            if ( recursive )
            {
                // With recursion, every descendant must itself be a special-order unit. A leaf
                // that is one returns true, because the loop has nothing to reject.
                foreach ( clsLineItem oLineItem in this.LineItems )
                {
                    if ( !oLineItem.IsSpecialOrderUnit( true ) )
                    {
                        return false;
                    }
                }

                return true;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// If this line item is a Special Order Unit.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool SpecialOrderUnit
        {
            get
            {
                return this.bSpecialOrderUnit;
            }
            set
            {
                this.bSpecialOrderUnit = value;
            }
        }

	
        /// <summary>
        ///     If recursive is set to true, this will be true for only Special
        ///     Order line items that have no standard child treetypes and have
        ///     been approved, otherwise this will be false.
        ///     If recursive is set to false, this will be true for only Special
        ///     Order line items that have been approved.
        /// </summary>
	    public bool IsSpecialOrderApproved( bool recursive )
	    {
	        // An unapproved item returns false at once. Approval of the children is checked only
	        // when recursive is true.
	        if ( !this.SpecialOrderApproval )
	        {
	            return false;
	        }

            if ( recursive )
            {
                // A single unapproved descendant anywhere in the tree makes the whole item
                // unapproved.
                foreach ( clsLineItem oLineItem in this.LineItems )
                {
                    if ( !oLineItem.IsSpecialOrderApproved( true ) )
                    {
                        return false;
                    }
                }

                return true;
            }
            else
            {
                return true;
            }
	    }

        /// <summary>
        /// Whether the Special Order Unit has been approved and can be used 
        /// on an actual Quote
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool SpecialOrderApproval
        {
            get
            {
                return this.bSpecialOrderApproval;
            }
            set
            {
                this.bSpecialOrderApproval = value;
            }
        }

        /// <summary>
        /// The date when the Special Order should automatically not be able to be opened.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public DateTime SpecialOrderExpireDate
        {
            get
            {
                return this.dtSpecialOrderExpireDate;
            }
            set
            {
                this.dtSpecialOrderExpireDate = value;
            }
        }

        /// <summary>
        ///     If the user has opened the Special Order Line Item and has
        ///     made any modifications to it.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool SpecialOrderOpened
        {
            set
            {
                this.bSpecialOrderOpened = value;
            }
            get
            {
                return bSpecialOrderOpened;
            }
        }

        /// <summary>
        ///     If the user has decided to copy this Special Order Line Item.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool SpecialOrderCanCopy
        {
            set
            {
                this.bSpecialOrderCanCopy = value;
            }
            get
            {
                return this.bSpecialOrderCanCopy;
            }
        }

        /// <summary>
        /// The date that the email was sent for approval for this
        /// Special Order Line Item. DateTime.MinValue tells us that
        /// there is no data.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public DateTime SpecialOrderEmailSent
        {
            set
            {
                this.dtSpecialOrderEmailSent = value;
            }
            get
            {
                return this.dtSpecialOrderEmailSent;
            }
        }

        /// <summary>
        /// The initial date that the Special Order Line Item was saved.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public DateTime SpecialOrderDate
        {
            set
            {
                this.dtSpecialOrderDate = value;
            }
            get
            {
                return this.dtSpecialOrderDate;
            }
        }

        /// <summary>
        /// The Special Order Status contains whether or not the Special
        /// Order has been configured with the Specs Page yet.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public SpecialOrderStatus specialOrderStatus
        {
            set
            {
                this.eSpecialOrderStatus = value;
            }
            get
            {
                return this.eSpecialOrderStatus;
            }
        }

        /// <summary>
        /// The Bill of Material that the Special Order Line Item uses.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string SpecialOrderBOM
        {
            set
            {
                this.sSpecialOrderBOM = value;
            }
            get
            {
                return this.sSpecialOrderBOM;
            }
        }

        /// <summary>
        /// The Routing that the Special Order Line Item uses.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string SpecialOrderRouting
        {
            set
            {
                this.sSpecialOrderRouting = value;
            }
            get
            {
                return this.sSpecialOrderRouting;
            }
        }

        /// <summary>
        /// Any extra data packed into a string that is created by the dealer.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string SpecialOrderIntegrationData
        {
            set
            {
                this.sSpecialOrderIntegrationData = value;
            }
            get
            {
                return this.sSpecialOrderIntegrationData;
            }
        }

        /// <summary>
        /// The date that the Special Order Line Item was approved.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public DateTime SpecialOrderApprovalDate
        {
            set
            {
                this.dtSpecialOrderApprovalDate = value;
            }
            get
            {
                return this.dtSpecialOrderApprovalDate;
            }
        }

        /// <summary>
        ///     If the Special Order Unit has had its overridden pricing set.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool SpecialUnitPricingSet
        {
            set
            {
                this.bSpecialUnitPricingSet = value;
            }
            get
            {
                return this.bSpecialUnitPricingSet;
            }
        }

		/// <summary>
		/// Special Order Drawing Data
		/// </summary>
		[DealerXMLExport(false, false, true, "")]
        public Stream SpecialUnitDrawing
		{
			set
			{
                // A null or zero-length stream clears the drawing. That lets the getter tell "no
                // drawing" apart from stored data.
                if ( value == null || value.Length == 0 )
				{
					this.m_btSpecialUnitDrawing = null;
				}
                else 
				{
                    // The stream is rewound so the whole content is read, even if the caller
                    // already read or wrote to it.
                    value.Position = 0;
                    this.m_btSpecialUnitDrawing = Zip.ZipData( BaseSerializationHelper.ReadFully( value ) );
				}
			}
			get
			{
                // When no drawing is stored, a new empty MemoryStream is returned instead of null,
                // so callers can always read Length.
                if ( this.m_btSpecialUnitDrawing != null && this.m_btSpecialUnitDrawing.Length > 0)
				{
					return BaseSerializationHelper.ReadFully(Zip.UnZipDataByte(this.m_btSpecialUnitDrawing));
				}
                else
                {
                    return new MemoryStream();
                }
			}
		}

        /// <summary>
        /// Special Order Drawing Data, gives native (compressed) data
        /// </summary>
        [DealerXMLExport(false, false, false, "")]
        public byte[] SpecialUnitDrawingNative
        {
            set
            {
                // This assigns the already-compressed bytes directly, with no zipping. Giving it
                // raw bytes would break the Stream getter's unzip.
                this.m_btSpecialUnitDrawing = value;
            }
            get
            {
                return this.m_btSpecialUnitDrawing;
            }
        }
        #endregion Special Order Line Item Data

        /// <summary>
        ///     The line item's hash codes that identify when make changes to a
        ///     line item that the customer won't expect to have anything
        ///     changed on their saved Quote until they
        ///     return it. May be null if there are no hash codes stored for this
        ///     line items.
        /// </summary>
        public LineItemHashCodes LineItemHashCode
        {
            get
            {
                return m_oLineItemHashCode;
            }

            set
            {
                m_oLineItemHashCode = value;
            }
        }

        /// <summary>
        /// has the user modified the pricemods for this line item
        /// </summary>
        /// <returns>true is pricing modifers are overriden</returns>
        public bool HaveModifedPriceMods()
        {
            bool bRetVal = false;
            foreach( NameValue.clsNameValueVisible oMod in pricemods )
            {
                // A modifier counts as user-modified when it is overridden or was added as a
                // custom entry. An empty list returns false.
                if ( oMod.Override ||
                    oMod.Custom )
                {
                    bRetVal = true;
                    break;
                }
            }

            return bRetVal;
		}

        /// <summary>
        /// Identifies if line item has an override price.
        /// </summary>
        /// <returns>boolean indicating whether a current price differs from config price</returns>
        public bool HasOverRiddenPrice()
        {
            bool bHasOverride = false;

            // A customer price override counts even on custom line items. For a custom item
            // without one, dealer overrides and modified mods or discounts are not considered, and
            // only the children are checked.
            if (this.OverrideCustomerPrice == true)
            {
                bHasOverride = true;
            }
            else if (this.ConfiguratorType == ConfiguratorTypes.CustomLineItem)
            {
                bHasOverride = false;
            }
            else if (this.OverrideDealerPrice == true || this.HaveModifedPriceMods() || this.HaveModifedDiscounts())
            {
                bHasOverride = true;
            }

            // If this item has no override, the whole child tree is searched depth-first, stopping
            // at the first child that reports one.
            if (!bHasOverride)
            {
                // An item with no children and no override of its own returns false.
                foreach (clsLineItem oRelatedItem in this.LineItems)
                {
                    bHasOverride = oRelatedItem.HasOverRiddenPrice();

                    if (bHasOverride)
                    {
                        break;
                    }
                }
            }

            return bHasOverride;
        }
        /// <summary>
        /// Identifies if line item has an dealer price override.
        /// </summary>
        /// <returns>boolean indicating whether a current dealer price differs from config price</returns>
        public bool HasDealerPriceOverride()
        {
            bool bHasOverride = false;

            // Only this item's own flag is checked here, then each child subtree in turn.
            // Discounts and modifiers are not considered.
            if (this.OverrideDealerPrice == true )
            {
                bHasOverride = true;
            }
           
            if (!bHasOverride)
            {
                foreach (clsLineItem oRelatedItem in this.LineItems)
                {
                    bHasOverride = oRelatedItem.HasDealerPriceOverride();

                    if (bHasOverride)
                    {
                        break;
                    }
                }
            }

            return bHasOverride;
        }
        /// <summary>
        /// This reports whether this item or any descendant has its customer price overridden.
        /// </summary>
        public bool HasCustomerPriceOverride()
        {
            bool bHasOverride = false;

            // Only the explicit override flag counts. The configurator type is not looked at here,
            // unlike in HasOverRiddenPrice.
            if ( this.OverrideCustomerPrice == true )
            {
                bHasOverride = true;
            }

            if ( !bHasOverride )
            {
                foreach ( clsLineItem oRelatedItem in this.LineItems )
                {
                    bHasOverride = oRelatedItem.HasCustomerPriceOverride();

                    if ( bHasOverride )
                    {
                        break;
                    }
                }
            }

            return bHasOverride;
        }
        /// <summary>
        /// This reports whether this item or any descendant has an overridden or custom discount or
        /// price modifier.
        /// </summary>
        public bool HasCustomDiscountsOrMods()
        {
            bool bHasOverride = false;

            if ( this.HaveModifedPriceMods() || this.HaveModifedDiscounts() )
            {
                bHasOverride = true;
            }

            if ( !bHasOverride )
            {
                foreach ( clsLineItem oRelatedItem in this.LineItems )
                {
                    bHasOverride = oRelatedItem.HasCustomDiscountsOrMods();

                    if ( bHasOverride )
                    {
                        break;
                    }
                }
            }

            return bHasOverride;
        }
        /// <summary>
        /// Identifies whether the line item holds any Special Order data.
        /// </summary>
        /// <returns>true if any Special Order data is present</returns>
        public bool HasSpecialOrderData()
        {
            bool bHasOverride = false;

            // Any single non-empty special-order field is enough. The checks return at the first
            // hit, so their order only affects speed, not the result.
            if (SpecialOrderUnit == true)
            {
                return true;
            }
            if ((this.SpecialOrderAttachementFileName != null) && (this.SpecialOrderAttachementFileName.Length > 0))
            {
                return true;
            }

            if ((this.SpecialOrderAttachmentData != null) && (this.SpecialOrderAttachmentData.Length > 0))
            {
                return true;
            }
            if ((this.SpecialOrderAttachmentFileNameMulti != null) && (this.SpecialOrderAttachmentFileNameMulti.Length > 0))
            {
                return true;
            }

            if ((this.SpecialOrderAttachmentDataMulti != null) && (this.SpecialOrderAttachmentDataMulti.Length > 0))
            {
                return true;
            }

            if ((this.SpecialOrderBOM != null) && (this.SpecialOrderBOM.Length > 0))
            {
                return true;
            }

            if ((this.SpecialOrderChangesDocument != null) && (this.SpecialOrderChangesDocument.Length > 0))
            {
                return true;
            }

            if ( string.IsNullOrEmpty( this.SpecialOrderChangesInternalNotes ) == false )
            {
                return( true );
            }
            if ((this.SpecialOrderChangesNotApproved != null) && (this.SpecialOrderChangesNotApproved.Length > 0))
            {
                return true;
            }

            if ((this.SpecialOrderIntegrationData != null) && (this.SpecialOrderIntegrationData.Length > 0))
            {
                return true;
            }

            if (this.SpecialUnitDrawingSet == true)
            {
                return true;
            }

            // The None work status and scheduling type are treated as the untouched
            // defaults. Any other value counts as special-order data.
            if (this.SpecialOrderWorkStatus != SpecialOrderWorkStatuses.None)
            {
                return true;
            }

            if (this.SpecialOrderSchedulingType != SpecialOrderSchedulingTypes.None)
            {
                return true;
            }

            if (this.SpecialOrderQuantityReapproval == true)
            {
                return true;
            }

            if (this.SpecialOrderProcessComplete == true)
            {
                return true;
            }

            if (this.SpecialOrderCustomField1.Length > 0)
            {
                return true;
            }

            if (this.SpecialOrderCustomField2.Length > 0)
            {
                return true;
            }

            if (this.CustomTextField1.Length > 0)
            {
                return true;
            }            
        
            // Reached only when every check above found nothing, so the method returns false.
            return (bHasOverride);
        }

        /// <summary>
        /// Determines if the new line item has any taxes specific to the unit itself, excluding Freight, Handling, and Misc.
        /// </summary>
        /// <returns>bool</returns>
        public bool HasLineItemsTaxesData()
        {
            // A new default line item serves as the reference. Any taxable flag that differs from
            // a fresh item's default counts as line-specific tax data.
            clsLineItem oLineItem = new clsLineItem();

            if (this.DealerFreightTaxable != oLineItem.DealerFreightTaxable)
            {
                return true;
            }

            if (this.DealerHandlingTaxable != oLineItem.DealerHandlingTaxable)
            {
                return true;
            }

            if (this.DealerMiscTaxable != oLineItem.DealerMiscTaxable)
            {
                return true;
            }

            return (false);
        }

        /// <summary>
        /// has the user modified the discounts for this line item
        /// </summary>
        /// <returns>true is pricing Discounts are overriden</returns>
        public bool HaveModifedDiscounts()
        {
            bool bRetVal = false;
            foreach ( NameValue.clsNameValueVisible oMod in discounts )
            {
                // This uses the same rule as price modifiers. An overridden or custom discount
                // marks the item, and an empty list gives false.
                if ( oMod.Override ||
                    oMod.Custom )
                {
                    bRetVal = true;
                    break;
                }
            }

            return bRetVal;
        }

        public bool IsLocked
        {
            get
            {
                // The getter stores the result back into m_bIsLocked. Once the item is in
                // production or past its revision date, it stays locked even if that condition
                // later clears, until the setter assigns false.
                m_bIsLocked = productionstatus == ProductionStatus.InProduction ||
                              m_bIsLocked ||
                              (System.DateTime.Today > EarliestLastRevisionDate && EarliestLastRevisionDate != DateTime.MinValue);
                return m_bIsLocked;
            }
            set
            {
                // Setting the lock also sets or clears the pricing-change block. Clearing IsLocked
                // therefore clears the stored PreventPricingChanges flag as well.
                m_bIsLocked = value;
                m_bPreventPricingChanges = value;
            }
        }

        /// <summary>
        /// prenents changes to price and discount overrides and applies to children
        /// </summary>
        public bool PreventPricingChanges
        {
            get
            {
                // The stored flag is combined with the same revision-date rule as IsLocked and
                // with the TOOL routing status. Because of this, the property can return true even
                // after IsLocked was set to false.
                if ( m_bPreventPricingChanges ||
                    (System.DateTime.Today > EarliestLastRevisionDate && EarliestLastRevisionDate != DateTime.MinValue) ||
                    ManufacturingStatus == ( int ) RoutingStatus.TOOL )
                {
                    return true;
                }
                return false;
            }
        }

        #region public properties

        /// <summary>
        /// Gets or sets the production status.
        /// </summary>
        [DealerXMLExport(true, false, true, "Production Status")]
        public ProductionStatus productionStatus
        {
            get { return this.productionstatus; }
            set { this.productionstatus = value; }
        }

        /// <summary>
        /// Separate Packing charge for the Line Item.
        /// </summary>
        [DealerXMLExport(true, false, true, "Packing Charge")]
        public double PackingCharge
        {
            set
            {
                // When the quotation-wide rounding switch is on, money values are stored rounded
                // to cents, with halves going away from zero. For example, 2.345 is stored as 2.35
                // and -2.345 as -2.35.
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    this.fPackingCharge = Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.fPackingCharge = value;
                }
            }
            get
            {
                return this.fPackingCharge;
            }
        }

        /// <summary>
        /// The two-step markup amount.
        /// </summary>
        [DealerXMLExport(true, false, false, "Two-Step Markup Amount")]
        public float TwoStepMarkupAmt
        {
            set
            {
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    // The rounding is done in double and then cast back to float. The stored float
                    // can therefore differ slightly from the exact two-decimal value.
                    this.fTwoStepMarkupAmt = ( float ) Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.fTwoStepMarkupAmt = value;
                }
            }
            get
            {
                return this.fTwoStepMarkupAmt;
            }
        }

        /// <summary>
        /// The two-step markup percentage.
        /// </summary>
        [DealerXMLExport(true, false, false, "Two-Step Markup Percentage")]
        public float TwoStepMarkupPct
        {
            set
            {
                // A precision of -1 means percentages are stored unrounded. Otherwise the value is
                // rounded to that many decimals, with halves going away from zero.
                if ( clsQuotation.PercentRoundingPrecision != -1 )
                {
                    this.fTwoStepMarkupPct = ( float ) Math.Round( value, CommonLibrary.Quotation.clsQuotation.PercentRoundingPrecision, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.fTwoStepMarkupPct = value;
                }
            }
            get
            {
                return this.fTwoStepMarkupPct;
            }
        }

        /// <summary>
        /// Gets the Standard price of the ?.
        /// </summary>
        [DealerXMLExport(true, false, false, "Dealer Price")]
        public double DealerPrice
        {
            set
            {
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    this.dDealerPrice = Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.dDealerPrice = value;
                }
            }
            get
            {
                return this.dDealerPrice;
            }
        }

        /// <summary>
        /// Gets the OVERRIDDEN Standard price of the ITEM
        /// </summary>
        [DealerXMLExport(true, false, false, "Overridden Dealer Price")]
        public double OverriddenDealerPrice
        {
            set
            {
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    this.dOverriddenDealerPrice = Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.dOverriddenDealerPrice = value;
                }
            }
            get
            {
                return this.dOverriddenDealerPrice;
            }
        }

        /// <summary>
        /// Whether or not we should apply Discount and Special Price to Overridden Dealer Price.
        /// </summary>
        [DealerXMLExport(true, false, false, "Apply Discount To Overridden Dealer Price")]
        public bool ApplyDiscToOverriddenDealerPrice
        {
            set
            {
                this.bApplyDiscToOverriddenDealerPrice = value;
            }
            get
            {
                return this.bApplyDiscToOverriddenDealerPrice;
            }
        }

        /// <summary>
        /// Gets the customer list price of the ?.
        /// </summary>
        [DealerXMLExport(true, false, false, "Customer List Price")]
        public double CustomerListPrice
        {
            set
            {
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    this.m_dCustomerListPrice = Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.m_dCustomerListPrice = value;
                }
            }
            get
            {
                return this.m_dCustomerListPrice;
            }
        }



        /// <summary>
        /// Gets the cached customer extended price of the ?.
        /// </summary>
        [DealerXMLExport(true, false, false, "Cached Customer Extended Price")]
        public double CachedCustomerExtendedPrice
        {
            set
            {
                // Cached values are stored exactly as given, with no cent rounding, unlike the
                // live price setters.
                this.m_dCachedCustomerExtendedPrice = value;
            }
            get
            {
                return this.m_dCachedCustomerExtendedPrice;
            }
        }

        /// <summary>
        /// Gets the cached customer price of the ?.
        /// </summary>
        [DealerXMLExport(true, false, false, "Cached Customer Price")]
        public double CachedCustomerPrice
        {
            set
            {
                this.m_dCachedCustomerPrice = value;
            }
            get
            {
                return this.m_dCachedCustomerPrice;
            }
        }

        /// <summary>
        /// Gets the cached customer list price of the ?.
        /// </summary>
        [DealerXMLExport(true, false, false, "Cached Customer List Price")]
        public double CachedCustomerListPrice
        {
            set
            {
                this.m_dCachedCustomerListPrice = value;
            }
            get
            {
                return this.m_dCachedCustomerListPrice;
            }
        }

        /// <summary>
        /// Gets the cached dealer quote price of the ?.
        /// </summary>
        [DealerXMLExport(true, false, false, "Cached Dealer Quote Price")]
        public double CachedDealerQuotePrice
        {
            set
            {
                this.m_dCachedDealerQuotePrice = value;
            }
            get
            {
                return this.m_dCachedDealerQuotePrice;
            }
        }


        /// <summary>
        /// Gets the customer discountable amount of the ?.
        /// </summary>
        [DealerXMLExport(true, false, false, "Customer Discountable Amount")]
        public double CustomerDiscountableAmount
        {
            set
            {
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    this.m_dCustomerDiscountableAmount = Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.m_dCustomerDiscountableAmount = value;
                }
            }
            get
            {
                return this.m_dCustomerDiscountableAmount;
            }
        }
        [DealerXMLExport(false, false, false, "")]
        public double OriginalDealerPrice
        {
            get
            {
                return this.dOriginalDealerPrice;
            }
            set
            {
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    this.dOriginalDealerPrice = Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.dOriginalDealerPrice = value;
                }
            }
        }

        /// <summary>
        /// Gets the dealer extended price of the ?.
        /// </summary>
        public double DealerExtendedPrice
        {
            set
            {
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    this.dDealerExtendedPrice = Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.dDealerExtendedPrice = value;
                }
            }
            get
            {
                return this.dDealerExtendedPrice;
            }
        }

        /// <summary>
        /// Gets the two-step price of the ?.
        /// </summary>
        [DealerXMLExport(true, false, true, "Two-Step Price")]
        public double TwoStepPrice
        {
            set
            {
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    this.dTwoStepPrice = Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.dTwoStepPrice = value;
                }
            }
            get
            {
                return this.dTwoStepPrice;
            }
        }

        /// <summary>
        /// Gets the two-step extended price of the ?.
        /// </summary>
        [DealerXMLExport(true, false, true, "Two-Step Extended Price")]
        public double TwoStepExtendedPrice
        {
            set
            {
                if ( clsQuotation.RoundPricesBeforeStoring )
                {
                    this.dTwoStepExtendedPrice = Math.Round( value, 2, MidpointRounding.AwayFromZero );
                }
                else
                {
                    this.dTwoStepExtendedPrice = value;
                }
            }
            get
            {
                return this.dTwoStepExtendedPrice;
            }
        }

        /// <summary>
        /// Gets the line item name of ITEM
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public string LineItemName
        {
            set
            {
                this.sLineItemName = value;
            }
            get
            {
                return this.sLineItemName;
            }
        }

        /// <summary>
        /// Gets the discounts of ITEM
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList Discounts
        {
            set
            {
                discounts = value;
            }
            get
            {
                return discounts;
            }
        }

        /// <summary>
        /// Gets the configurator type of ITEM
        /// </summary>
        [DealerXMLExport(true, false, true, "Configurator Type")]
        public ConfiguratorTypes ConfiguratorType
        {
            set
            {
                configuratorType = value;
            }
            get
            {
                return configuratorType;
            }
        }

        /// <summary>
        /// Gets the catalog item type of ITEM
        /// </summary>
        [DealerXMLExport(true, false, true, "Item Type")]
        public string CatalogItemType
        {
            set
            {
                catalogItemType = value;
            }
            get
            {
                return catalogItemType;
            }
        }

        /// <summary>
        /// Gets the boolean describing whether the quantity is based on a decimal or no
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public bool QuantityCanHaveDecimal
        {
            set
            {
                this.bQuantityCanHaveDecimal = value;
            }
            get
            {
                return bQuantityCanHaveDecimal;
            }
        }

        /// <summary>
        /// Gets the quantity of ITEM
        /// </summary>
        [DealerXMLExport(true, false, true, "Quantity")]
        public float LineItemQuantity
        {
            set
            {
                this.fLineItemQuantity = value;
            }
            get
            {
                return this.fLineItemQuantity;
            }
        }

        /// <summary>
        /// Gets the limitations of ITEM
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public string Limitations
        {
            set
            {
                // NOTE:  it is possible for the value to be null if the user editor does not
                // yet have a value.
                if ( value != null && value.Trim().Length > 0 )
                {
                    this.btLimitations = Zip.ZipData( value );
                }
                else
                {
                    this.btLimitations = null;
                }
            }
            get
            {
                string sLimitations = "";

                // A null store yields an empty string rather than null.
                if ( this.btLimitations != null )
                    sLimitations = Zip.UnZipData( btLimitations );

                return sLimitations;
            }
        }

        /// <summary>
        /// Gets the limitations of ITEM - used by serialization
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public byte[] LimitationsNative
        {
            set
            {
                // This must receive the compressed form, because the getter of Limitations unzips
                // whatever is stored here.
                this.btLimitations = value;
            }
            get
            {
                return this.btLimitations;
            }
        }
        #region Piping Suite Specific info

        /// <summary>
        /// Gets the line colors of ITEM
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public List<string> LineColors
        {
            set
            {
                alLineColors = value;
            }
            get
            {
                return alLineColors;
            }
        }
        #endregion
        /// <summary>
        /// Gets the configurator id of ITEM
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public System.Guid ConfiguratorID
        {
            set
            {
                configuratorID = value;
            }
            get
            {
                return configuratorID;
            }
        }

        /// <summary>
        /// Gets the extra data of ITEM
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public string ExtraData
        {
            set
            {
                // Only catalog-configurator items rebuild the parsed object when the raw string is
                // set. For other types, ExtraDataClass keeps its earlier content until it is next
                // reloaded.
                if ( this.ConfiguratorType == ConfiguratorTypes.Catalog )
                {
                    this.ExtraDataClass = new ExtraData( value );
                }
                // The raw text is stored compressed. The getter returns an empty string, never
                // null, when nothing is stored.
                this.m_btExtraData = Zip.ZipData( value );
            }
            get
            {
                string sExtraData = string.Empty;

                if ( this.m_btExtraData != null && this.m_btExtraData.Length > 0 )
                    sExtraData = Zip.UnZipData( this.m_btExtraData );

                return sExtraData;
            }
        }

        /// <summary>
        /// Gets the extra data of ITEM - used by serialization
        /// </summary>
        [DealerXMLExport(false, false, false, "")]
        public byte[] ExtraDataNative
        {
            set
            {
                this.m_btExtraData = value;
            }
            get
            {
                return this.m_btExtraData;
            }
        }

        /// <summary>
        /// Gets the pricing modifiers of ITEM
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList PricingModifiers
        {
            set
            {
                pricemods = value;
            }
            get
            {
                return pricemods;
            }
        }
        #region Mess Mods
        
        /// <summary>
        /// Gets the line item's customer pricing modifiers
        /// This only gets the line item's.
        /// Use QuoteCustomerPricingModifiers.LoadCustomerPricingModifiers to refresh the data.
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList PricingModifiersCustomer
        {
            set
            {
                m_alCustomerPriceMods = value;
            }
            get
            {
                return m_alCustomerPriceMods;
            }
        }

        // This property is not passed to or from the PO system.
        public ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList PricingModifiersCustomerBase { get; set; }

        /// <summary>
        /// Gets the cost modifiers of ITEM
        /// </summary>
        public ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList CostMods
        {
            set
            {
                m_alCostMods = value;
            }
            get
            {
                return m_alCostMods;
            }
        }
        
        #endregion
        
        /// <summary>
        /// Gets the discount codes of ITEM
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public ZALDETIA.CommonLibrary.NameValue.DiscountCodeList DiscountCodes
        {
            set
            {
                this.discountcodes = value;
            }
            get
            {
                return discountcodes;
            }
        }

        /// <summary>
        /// The extra field slots the window and door configurator fills (059): the last two of the twelve, past the ten
        /// that the quote's own fields map to.
        /// </summary>
        public enum ExtraFieldNames
        {
            GlassCount = 10,
            WindowCount = 11
        }

        /// <summary>
        /// Gets the extra fields of ITEM
        /// </summary>
        [DealerXMLExport(true, true, true, "Extra Fields")]
        public System.Collections.ArrayList ExtraFields
        {
            set
            {
                alExtraFields = value;
            }
            get
            {
                return alExtraFields;
            }
        }

        /// <summary>
        /// Gets the line item id of ITEM
        /// </summary>
        [DealerXMLExport(true, false, true, "Line Item ID")]
        public System.Guid LineItemID
        {
            set
            {
                gLineItemID = value;
            }
            get
            {
                return gLineItemID;
            }
        }
		
        // ILeadTimeObject methods
        public Guid ID
        {
            get
            {
                // This exposes the line item ID under the lead-time interface. It is read-only
                // here, so changes go through LineItemID.
                return gLineItemID;
            }
        }

        /// <summary>
        /// Gets the shipping method one of ITEM
        /// </summary>
        [DealerXMLExport(false, true, true, "Shipping Method")]
        public System.Guid ShippingMethodID
        {
            set
            {
                gShippingMethodID = value;
            }
            get
            {
                return gShippingMethodID;
            }
        }

        /// <summary>
        /// Gets the shipping zone of ITEM
        /// </summary>
        [DealerXMLExport(false, true, true, "Shipping Zone")]
        public System.Guid ShippingZoneID
        {
            set
            {
                gShippingZoneID = value;
            }
            get
            {
                return gShippingZoneID;
            }
        }

        /// <summary>
        /// Gets the serialized drawing id of ITEM
        /// </summary>
        [DealerXMLExport(false, true, true, "Unit Drawing")]
        public Stream SerializedDrawingPrimes
        {
            set
            {
                // This follows the same rule as SpecialUnitDrawing. An empty or null stream clears
                // the stored bytes, and anything else is rewound and stored compressed.
                if ( value == null || value.Length == 0 )
                {
                    this.m_btSerializedDrawingPrimes = null;
                }
                else
                {
                    value.Position = 0;
                    this.m_btSerializedDrawingPrimes = Zip.ZipData( BaseSerializationHelper.ReadFully( value ) );
                }
            }
            get
            {
                if ( this.m_btSerializedDrawingPrimes != null && this.m_btSerializedDrawingPrimes.Length > 0 )
                {
                    return BaseSerializationHelper.ReadFully( Zip.UnZipDataByte( m_btSerializedDrawingPrimes ) );
                }
                return new MemoryStream();
            }
        }

        /// <summary>
        /// Gets the serialized drawing id of ITEM - used by serialization
        /// </summary>
        [DealerXMLExport(false, false, false, "")]
        public byte[] SerializedDrawingPrimesNative
        {
            set
            {
                this.m_btSerializedDrawingPrimes = value;
            }
            get
            {
                return this.m_btSerializedDrawingPrimes;
            }
        }

        /// <summary>
        /// Gets the line item order of ITEM
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public int LineItemOrder
        {
            set
            {
                lLineItemOrder = value;
            }
            get
            {
                return lLineItemOrder;
            }
        }

        /// <summary>
        /// Creates a smart clone of a clsLineItem which copies everything needed
        /// and sets all the necessary ID
        /// </summary>
        public clsLineItem SmartClone()
        {
            return SmartClone( true, true );
        }
        
        public clsLineItem SmartClone( bool GenerateNewLineItemIDs, bool SetMasterIDAsOriginalID )
        {
            // The copy constructor handles the IDs. The collections below are cloned element by
            // element, so edits to the clone's discounts and modifiers do not reach the source
            // item.
            clsLineItem oSmartClone = new clsLineItem( this, GenerateNewLineItemIDs, SetMasterIDAsOriginalID );

            // Ensure that the CreatedByInternalUser flag is always set onto the clone.
            oSmartClone.CreatedByInternalUser = CreatedByInternalUser;

            // When the flag is off, the backorder state is deliberately not carried over, so a
            // copied line always starts without a backorder.
            if(m_KeepBackorderStatusOnLICopy)
                oSmartClone.Backordered = m_isBackordered;
            else
                oSmartClone.Backordered = false;

            foreach ( NameValue.clsNameValueVisible oMod in discounts )
            {
                oSmartClone.Discounts.Add( ( NameValue.clsNameValueVisible ) ( oMod.Clone() ) );
            }

            foreach ( NameValue.clsNameValueVisible oMod in pricemods )
            {
                oSmartClone.PricingModifiers.Add( ( NameValue.clsNameValueVisible ) ( oMod.Clone() ) );
            }

            foreach ( NameValue.DiscountCode oDiscRef in discountcodes )
            {
                oSmartClone.discountcodes.Add( oDiscRef.Clone() );
            }
            #region Promotions
            foreach (AppliedPromotion oAppliedPro in this.AppliedPromotions)
            {
                oSmartClone.AppliedPromotions.Add(oAppliedPro.Clone());
            }
            #endregion
            #region Mess Mods
            foreach ( NameValue.clsNameValueVisible oMod in m_alCostMods )
            {
                oSmartClone.CostMods.Add( ( NameValue.clsNameValueVisible ) ( oMod.Clone() ) );
            }

            foreach ( NameValue.clsNameValueVisible oMod in m_alCustomerPriceMods )
            {
                oSmartClone.PricingModifiersCustomer.Add( (NameValue.clsNameValueVisible) ( oMod.Clone() ) );
            }

            // This loop runs over PricingModifiersCustomerBase, an auto-property with no
            // initializer in this file. Both the source and the clone must already have it set
            // before this point.
            foreach ( NameValue.clsNameValueVisible oMod in this.PricingModifiersCustomerBase )
            {
                oSmartClone.PricingModifiersCustomerBase.Add( ( NameValue.clsNameValueVisible ) ( oMod.Clone() ) );
            }

            foreach (NameValue.clsNameValueVisible oMod in this.TwoStepCompanyDiscounts)
            {
                oSmartClone.TwoStepCompanyDiscounts.Add((NameValue.clsNameValueVisible)(oMod.Clone()));
            }

            // Unlike the lists above, the customer promotion list is cloned as a whole. This
            // requires AppliedCustomerPromotions to be non-null on the source.
            oSmartClone.AppliedCustomerPromotions = this.AppliedCustomerPromotions.Clone();

            #endregion

            return oSmartClone;
        }

        #endregion
        #region IDealerXML Custom External methods

        private string GetFirstAttributeValue( XmlNode node )
        {

            // This reads the first attribute by position. The node must have at least one
            // attribute, and attribute order decides which value is returned.
            return node.Attributes[ 0 ].Value;
        }

		#endregion
        #region IPriceFields Members

        public int CustomLineType
        {
            get
            {
                return m_iCustomLineType;
            }
            set
            {
                m_iCustomLineType = value;
            }
        }

        public int PartNumber
        {
            get
            {
                return m_iPartNumber;
            }
            set
            {
                m_iPartNumber = value;
            }
        }
        public int ProductTypeID
        {
            get
            {
                return m_iProductTypeID;
            }
            set
            {
                m_iProductTypeID = value;
            }
        }
        public int ReasonCode
        {
            get
            {
                return m_iReasonCode;
            }
            set
            {
                m_iReasonCode = value;
            }
        }

        public DateTime ReasonCodeDate
        {
            get
            {
                return m_dtReasonDate;
            }
            set
            {
                m_dtReasonDate = value;
            }
        }
        public int ResponsibilityCode
        {
            get
            {
                return m_iResponsibilityCode;
            }
            set
            {
                m_iResponsibilityCode = value;
            }
        }
        public string RefOrderNum
        {
            get
            {
                return m_sRefOrderNum;
            }
            set
            {
                m_sRefOrderNum = value;
            }
        }
        public MultiLevelBOMFlatList CostInformation
        {
            get
            {
                return m_oCostInformation;
            }
            set
            {
                m_oCostInformation = value;
            }
        }
        public string RefSpacerNum
        {
            get
            {
                return m_sRefSpacerNum;
            }
            set
            {
                m_sRefSpacerNum = value;
            }
        }
        public string RefItemNum
        {
            get
            {
                return m_sRefItemNum;
            }
            set
            {
                m_sRefItemNum = value;
            }
        }
        public string RefSequenceNum
        {
            get
            {
                return m_sRefSequenceNum;
            }
            set
            {
                m_sRefSequenceNum = value;
            }
        }
        #region Price Adjustment
        [DealerXMLExport(true, false, false, "Dealer Price Adjustment Percentage")]
        public float PriceAdjustmentFactor
        {
            get
            {
                return (m_fPriceAdjustmentPct);
            }
            set
            {
                m_fPriceAdjustmentPct = value;
            }
        }
        #endregion
        #region Service Charge
        [DealerXMLExport(true, false, false, "Service Charge")]
        public double ServiceCharge
        {
            get
            {
                return (m_dServiceCharge);
            }
            set
            {
                m_dServiceCharge = value;
            }
        }
        #endregion
        #endregion

        /// <summary>
        /// Additional company discounts from the two step process
        /// </summary>
        public NameValue.clsNameValueVisibleList TwoStepCompanyDiscounts
        {
            get
            {
                return m_lTwoStepCompanyDiscounts;
            }
            set
            {
                m_lTwoStepCompanyDiscounts = value;
            }
        }

        #region Touch Quote

        public TouchQuoteLineItemData TouchQuote { get; set; }

        public AppliedCustomerPromotionList AppliedCustomerPromotions { get; set; }

        #endregion

        public LineItemSourceType LineItemSourceType { get; set; }

        #region Quick Quote

        /// <summary>
        /// Used currently only in Quick Quote.
        /// </summary>
        public AppliedPromotionList AppliedPromotions { get; set; }

        #endregion

        #region Misc
        /// <summary>
        /// Sets Prices, Quantity and Extended prices in according to quantity passed (Negative and Positive)
        /// </summary>
        /// <param name="Quantity">Quantity may be negative or positive</param>
        /// <param name="Recursive">IF true it will process this line item and the childs recursivly</param>
        /// <param name="ComputeExtendedPrices">If true, extended prices, total price, total prices will be calculated</param>
        public void SetPricesQuantity( float Quantity, bool Recursive, bool ComputeExtendedPrices )
        {
            //First set quantity 
            this.fQuantity = Quantity;

            // With ComputeExtendedPrices set, the prices take the quantity's sign and extended
            // prices are recomputed from the new quantity, but only for this item. Children are
            // handled by the recursive loop below, not by that call.
            if ( ComputeExtendedPrices )
            {
                this.SetPricesQuantity( Quantity < 0, ComputeExtendedPrices, false );
            }

            if ( Recursive )
            {

                foreach ( clsLineItem oLineItem in this.LineItems )
                {

                    // Each child is given the parent's quantity as is, not multiplied by its own
                    // per-unit quantity.
                    oLineItem.SetPricesQuantity( Quantity, Recursive, ComputeExtendedPrices );
                }

            }
        }

        public void SetPricesQuantityNegative( bool ComputeExtendedPrices, bool Recursive )
        {
            // Negative and positive are the same operation with the sign flag flipped. Note that
            // these wrappers take the compute flag before the recursive flag.
            this.SetPricesQuantity( true, ComputeExtendedPrices, Recursive );
        }

        public void SetPricesQuantityPositive( bool ComputeExtendedPrices, bool Recursive )
        {
            this.SetPricesQuantity( false, ComputeExtendedPrices, Recursive );
        }

        private void SetPricesQuantity( bool SetNegative, bool ComputeExtendedPrices, bool Recursive )
        {
            // The multiplier is either 1 or -1. Every signed field below is rebuilt as its
            // absolute value times this factor.
            int Negative = 1;

            if ( SetNegative )
                Negative = -1;

            // The sign is applied to the absolute value, so calling this twice with the same
            // direction leaves the values unchanged. For example, a quantity of -3 with
            // SetNegative false becomes 3, and stays 3 on a repeat call.
            this.fQuantity = Math.Abs( this.fQuantity ) * Negative;

            if ( ComputeExtendedPrices )
            {
                // Extended prices are recomputed as quantity times unit price before the unit
                // prices are re-signed below. Math.Abs makes the product's sign irrelevant. For
                // example, a quantity of -2 and a customer price of 5 give |-10| = 10, which
                // becomes -10 when SetNegative is true.
                this.dCustomerExtendedPrice = Math.Abs(this.fQuantity * this.dCustomerPrice) * Negative;
                this.dDealerExtendedPrice = Math.Abs(this.fQuantity * this.dDealerPrice) * Negative;
                this.dManufacturerExtendedPrice = Math.Abs(this.fQuantity * this.dManufacturerPrice) * Negative;
                this.dManufacturerExtendedCost = Math.Abs(this.fQuantity * this.dManufacturerCost) * Negative;
            }
            else
            {
                // Without recomputing, only the sign of each stored extended value is flipped and
                // its magnitude is kept. This matters where extended prices were overridden and no
                // longer equal quantity times price.
                this.dCustomerExtendedPrice = Math.Abs(this.dCustomerExtendedPrice) * Negative;
                this.dDealerExtendedPrice = Math.Abs(this.dDealerExtendedPrice) * Negative;
                this.dManufacturerExtendedPrice = Math.Abs(this.dManufacturerExtendedPrice) * Negative;
                this.dManufacturerExtendedCost = Math.Abs(this.dManufacturerExtendedCost) * Negative;
            }

            // Unit prices are re-signed after the extended prices are computed. Because Math.Abs
            // is applied to the product, that order does not change the extended magnitudes.
            this.dCustomerPrice = Math.Abs(this.dCustomerPrice) * Negative;
            this.dDealerPrice = Math.Abs(this.dDealerPrice) * Negative;
            this.dManufacturerPrice = Math.Abs(this.dManufacturerPrice) * Negative;
            this.dManufacturerCost = Math.Abs(this.dManufacturerCost) * Negative;
            this.dListPrice = Math.Abs(this.dListPrice) * Negative;

            if ( Recursive )
            {
                foreach ( clsLineItem oLineItem in this.LineItems )
                {
                    // Children always receive the same sign and compute flag, and recursion
                    // continues through the whole subtree.
                    oLineItem.SetPricesQuantity( SetNegative, ComputeExtendedPrices, true );
                }
            }
        }

        public void SetQuantityNegative( bool ComputeExtendedPrices, bool Recursive )
        {
            // The same argument order applies here: the compute flag first, then recursion.
            this.SetQuantity( true, ComputeExtendedPrices, Recursive );
        }

        public void SetQuantityPositive( bool ComputeExtendedPrices, bool Recursive )
        {
            this.SetQuantity( false, ComputeExtendedPrices, Recursive );
        }
        #endregion
    }
}
