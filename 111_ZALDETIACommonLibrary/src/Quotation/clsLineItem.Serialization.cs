/*
 * Restores a line item's state from a binary stream written by a matching writer. It reads a
 * version number, then a set of named presence flags, then every field in one fixed sequence. The
 * flag set built by CreateFENMEROBitContainerCollection decides which optional values are in the
 * stream: a value is read only when its flag is set, and otherwise nothing is consumed and the
 * member keeps the value it had before the call. Nested members such as drawings, discounts, child
 * collections and warranties load themselves from the same reader at their place in the sequence.
 * A second flag collection at the very end is handed to ReadBinarySerializationBitFlags, and the
 * reader is closed only when this item is not being loaded as part of a parent.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsLineItem
    {
        //**************************************************************************************************************************
        //**************************************************************************************************************************
        //**************************************************************************************************************************
        //**************************************************************************************************************************
        //**************************************************************************************************************************
        //**************************************************    BINARY   ***********************************************************
        //**************************************************************************************************************************
        //**************************************************************************************************************************
        //**************************************************************************************************************************
        //**************************************************************************************************************************
        //**************************************************************************************************************************
        //**************************************************************************************************************************
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The stream must start with the version number. Reading it first means a mismatch is
            // caught before any member of this item has been changed.
            Int16 iVersionNumber = reader.ReadOptimizedInt16();

            // Only version 1 is accepted. Any other value, for example 2 or 0, throws with the
            // reader's version-mismatch message instead of trying to read a layout this code does
            // not handle.
            if (iVersionNumber != 1)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            #region BitFlags to save space for default values
            // The presence flags come right after the version and must be loaded before any
            // optional field, because every conditional read below depends on them. Lookups go by
            // key string, so the read order below need not follow the list order:
            // CustomerDeliveryDate (entry 32) is checked before CustomerDiscountableAmount (entry
            // 0).
            var oFENMEROBitContainers = CreateFENMEROBitContainerCollection();
            oFENMEROBitContainers.LoadBinarySerialization(reader);
            #endregion BitFlags to save space for default values

            // From here on the reader is strictly sequential. Each call consumes exactly the next
            // value the writer emitted, so the calls must keep the writer's order and use the same
            // read method for each value. Inserting, removing or reordering a read, or swapping
            // ReadInt32 for ReadOptimizedInt32, shifts every following value and corrupts the rest
            // of the item, including nested collections.
            AdditionalDrawings.LoadBinarySerialization(reader);
            // Enum members are stored as integers and cast without a range check. An integer with
            // no matching enum member is therefore accepted as an undefined enum value rather than
            // raising an error.
            AssemblyType = (AssemblyTypes)reader.ReadOptimizedInt32();
            Canceled = (CanceledStatus)reader.ReadOptimizedInt32();
            VendorIndependentCanceled = (CanceledStatus)reader.ReadOptimizedInt32();
            // The five category strings are read in numeric order, followed by CategoryCode and
            // Comment. All of them are unconditional.
            Category1 = reader.ReadString();
            Category2 = reader.ReadString();
            Category3 = reader.ReadString();
            Category4 = reader.ReadString();
            Category5 = reader.ReadString();
            CategoryCode = reader.ReadString();
            Comment = reader.ReadString();
            ConfigurationStatus = (ConfigurationStatus)reader.ReadOptimizedInt32();
            this.configuratorID = reader.ReadGuid();
            ConfiguratorType = (ConfiguratorTypes)reader.ReadOptimizedInt32();
            // Collection members such as CostMods load in place from the shared reader. The next
            // scalar read lines up only because each one leaves the reader right after its own
            // data.
            CostMods.LoadBinarySerialization(reader);
            CPRNumber = reader.ReadString();
            this.m_oColorCode.LoadBinarySerialization(reader);
            CustomColorType = reader.ReadString();
            // This is an optional field. When the flag is clear no date is read and
            // CustomerDeliveryDate keeps its current value, so the next read goes straight to the
            // discountable-amount check.
            if (oFENMEROBitContainers["CustomerDeliveryDate"])
            {
                this.CustomerDeliveryDate = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["CustomerDiscountableAmount"])
            {
                this.CustomerDiscountableAmount = reader.ReadDouble();
            }
            // The customer price values here have no flag and are always read, whatever the flags
            // say.
            this.CustomerExtendedPrice = reader.ReadDouble();
            CustomerListPrice = reader.ReadDouble();
            CustomerListPriceService = reader.ReadDouble();
            CustomerPrice = reader.ReadDouble();

            CustomLineType = reader.ReadOptimizedInt32();
            DealerExtendedPrice = reader.ReadDouble();
            // Trace of a gated value: with the DealerFreight flag set, the read after
            // DealerExtendedPrice is a Double for DealerFreight and then the integer for
            // DealerFreightTaxable. With the flag clear, the integer for DealerFreightTaxable is
            // the very next read. The writer must make the same choice from the same flag, or
            // every later value is misread.
            if (oFENMEROBitContainers["DealerFreight"])
            {
                DealerFreight = reader.ReadDouble();
            }
            DealerFreightTaxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            if (oFENMEROBitContainers["DealerHandling"])
            {
                DealerHandling = reader.ReadDouble();
            }
            DealerHandlingTaxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            if (oFENMEROBitContainers["DealerMarkupAmt"])
            {
                DealerMarkupAmt = reader.ReadDouble();
            }
            if (oFENMEROBitContainers["DealerMarkupPct"])
            {
                DealerMarkupPct = reader.ReadDouble();
            }
            if (oFENMEROBitContainers["DealerMisc"])
            {
                DealerMisc = reader.ReadDouble();
            }
            // The taxable setting for each dealer charge (freight, handling, misc) is read whether
            // or not the charge amount itself was present, so the tax type is always in the
            // stream.
            this.DealerMiscTaxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            DealerPrice = reader.ReadDouble();
            if (oFENMEROBitContainers["DealerQuotePrice"])
            {
                DealerQuotePrice = reader.ReadDouble();
            }
            // Description and DescriptionXML are two separate strings read back to back; nothing
            // here derives one from the other.
            Description = reader.ReadString();
            DescriptionXML = reader.ReadString();
            DiscountCodes.LoadBinarySerialization(reader);
            Discounts.LoadBinarySerialization(reader);
            // DPNegative and DPPositive are read as Single, not Double. The stored width must stay
            // Single to keep the stream aligned.
            if (oFENMEROBitContainers["DPNegative"])
            {
                DPNegative = reader.ReadSingle();
            }
            if (oFENMEROBitContainers["DPPositive"])
            {
                DPPositive = reader.ReadSingle();
            }
            // The expected purchase date and the expected release date each have their own flag,
            // so either can be present without the other.
            if (oFENMEROBitContainers["ExpectedPurchaseDate"])
            {
                ExpectedPurchaseDate = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["ExpectedReleaseToManufacturingDate"])
            {
                ExpectedReleaseToManufacturingDate = reader.ReadDateTime();
            }
            // Raw byte arrays are assigned as read. ExtraDataNative, Image and the other byte
            // members get the bytes without any decoding here.
            ExtraDataNative = reader.ReadByteArray();
            // ExtraFields, LineColors and ManagedAccessoryCodeList are built by
            // BaseSerializationHelper from the reader and assigned from its return value. The
            // collections elsewhere in this method instead load into their existing instances.
            this.ExtraFields = BaseSerializationHelper.LoadStringBinarySerialization(reader);
            Family = reader.ReadString();

            if (oFENMEROBitContainers["FreightCharge"])
            {
                FreightCharge = reader.ReadDouble();
            }

            if (oFENMEROBitContainers["FreightPct"])
            {
                FreightPct = reader.ReadSingle();
            }
            GLCode = reader.ReadString();
            Image = reader.ReadByteArray();
            Installable = (Installable)reader.ReadOptimizedInt32();
            IntegrationData = reader.ReadString();
            IntegrationID = reader.ReadString();

            // JambDepth is optional and read as Single, while JambDepthText right after it is
            // always read.
            if (oFENMEROBitContainers["JambDepth"])
            {
                JambDepth = reader.ReadSingle();
            }
            JambDepthText = reader.ReadString();

            if (oFENMEROBitContainers["LaborBucketAmt"])
            {
                LaborBucketAmt = reader.ReadDouble();
            }

            if (oFENMEROBitContainers["LaborBucketPct"])
            {
                LaborBucketPct = reader.ReadSingle();
            }
            // LastModified and LastRevisionDate are unconditional, while LastRepriceDate between
            // them is present only when its flag is set.
            LastModified = reader.ReadDateTime();
            if (oFENMEROBitContainers["LastRepriceDate"])
            {
                LastRepriceDate = reader.ReadDateTime();
            }
            LastRevisionDate = reader.ReadDateTime();
            // LeadTime is read with ReadInt32, whereas neighbouring integers such as LineItemOrder
            // use ReadOptimizedInt32. Each value must match the encoding the writer used for it.
            LeadTime = reader.ReadInt32();
            LimitationsNative = reader.ReadByteArray();
            LineColors = BaseSerializationHelper.LoadBinarySerialization(reader);
            // LineItemHashCode loads itself from the reader before LineItemID is read, so its data
            // comes ahead of the ID in the stream.
            LineItemHashCode.LoadBinarySerialization(reader);
            this.LineItemID = reader.ReadGuid();
            LineItemName = reader.ReadString();
            LineItemOrder = reader.ReadOptimizedInt32();
            LineItemQuantity = reader.ReadSingle();
            // LineItems loads its whole collection here, in the middle of this item's own data.
            // The reads after it continue this item only because the collection leaves the reader
            // right after its last byte.
            LineItems.LoadBinarySerialization(reader);
            LineLevel = reader.ReadOptimizedInt32();
            LINotes = reader.ReadString();
            ListPrice = reader.ReadDouble();
            ManagedAccessoryCode = reader.ReadString();
            ManagedAccessoryCodeList = BaseSerializationHelper.LoadBinarySerialization(reader);
            // ManagedAccessoryInformationList loads into its existing collection.
            // ManagedAccessoryCodeList just above is instead replaced by the helper's return
            // value.
            ManagedAccessoryInformationList.LoadBinarySerialization(reader);
            if (oFENMEROBitContainers["ManufacturerCost"])
            {
                ManufacturerCost = reader.ReadDouble();
            }
            if (oFENMEROBitContainers["ManufacturerExtendedCost"])
            {
                ManufacturerExtendedCost = reader.ReadDouble();
            }
            ManufacturerExtendedPrice = reader.ReadDouble();
            if (oFENMEROBitContainers["ManufacturerFreight"])
            {
                ManufacturerFreight = reader.ReadDouble();
            }
            ManufacturerPrice = reader.ReadDouble();
            // ManufacturingStatus is kept as a plain integer, not cast to an enum, unlike
            // productionStatus further down.
            ManufacturingStatus = reader.ReadOptimizedInt32();

            if (oFENMEROBitContainers["MarkupAmt"])
            {
                MarkupAmt = reader.ReadDouble();
            }

            if (oFENMEROBitContainers["MarkupPct"])
            {
                MarkupPct = reader.ReadDouble();
            }

            if (oFENMEROBitContainers["MaximumQty"])
            {
                MaximumQty = reader.ReadSingle();
            }

            Number = reader.ReadOptimizedInt32();
            if (oFENMEROBitContainers["OrderDate"])
            {
                OrderDate = reader.ReadDateTime();
            }
            if (oFENMEROBitContainers["OriginalDealerPrice"])
            {
                OriginalDealerPrice = reader.ReadDouble();
            }
            if (oFENMEROBitContainers["OriginalCustomerPrice"])
            {
                OriginalCustomerPrice = reader.ReadDouble();
            }
            // OriginalLineItemID uses ReadOptimizedGuid, while LineItemID above used ReadGuid; the
            // two encodings are not interchangeable.
            OriginalLineItemID = reader.ReadOptimizedGuid();
            if (oFENMEROBitContainers["OriginalListPrice"])
            {
                OriginalListPrice = reader.ReadDouble();
            }
            if (oFENMEROBitContainers["OriginalManufacturerPrice"])
            {
                OriginalManufacturerPrice = reader.ReadDouble();
            }
            // OrigNumber uses the optimized integer encoding, while OSMCount right after it uses
            // ReadInt32.
            OrigNumber = reader.ReadOptimizedInt32();
            OSMCount = reader.ReadInt32();
            if (oFENMEROBitContainers["OverriddenDealerPrice"])
            {
                OverriddenDealerPrice = reader.ReadDouble();
            }
            if (oFENMEROBitContainers["PackingCharge"])
            {
                PackingCharge = reader.ReadDouble();
            }
            // PartNumber is read as a 32-bit integer, not as a string.
            PartNumber = reader.ReadInt32();
            PKNotes = reader.ReadString();
            if (oFENMEROBitContainers["POLineItem"])
            {
                // POLineItem loads into its existing instance only when its flag is set. When the
                // flag is clear, nothing is consumed and the instance is left as it was.
                POLineItem.LoadBinarySerialization(reader);
            }
            PONumber = reader.ReadString();
            if (oFENMEROBitContainers["PriceAdjustmentFactor"])
            {
                PriceAdjustmentFactor = reader.ReadSingle();
            }
            if (oFENMEROBitContainers["PriceChangeType"])
            {
                // PriceChangeType is a Guid gated by its flag. Its entry in the flag list is 67,
                // far from the date flags read around it, which works only because lookups go by
                // key.
                PriceChangeType = reader.ReadGuid();
            }

            // PricingModifiers loads before PricingModifiersCustomer; the stream fixes that order.
            PricingModifiers.LoadBinarySerialization(reader);
            PricingModifiersCustomer.LoadBinarySerialization(reader);
            ProductCode = reader.ReadString();
            productionStatus = (ProductionStatus)reader.ReadOptimizedInt32();
            ProjectName = reader.ReadString();
            if (oFENMEROBitContainers["PurchaseDate"])
            {
                PurchaseDate = reader.ReadDateTime();
            }
            PurchasingLeadTime = reader.ReadInt32();
            PurchasingStatus = reader.ReadOptimizedInt32();
            // Quantity is read here as Single, separately from LineItemQuantity read earlier; they
            // are two distinct stored values.
            Quantity = reader.ReadSingle();
            ReasonCode = reader.ReadOptimizedInt32();
            if (oFENMEROBitContainers["ReasonCodeDate"])
            {
                ReasonCodeDate = reader.ReadDateTime();
            }
            RefItemNum = reader.ReadString();
            RefOrderNum = reader.ReadString();
            RefSequenceNum = reader.ReadString();
            RefSpacerNum = reader.ReadString();

            if (oFENMEROBitContainers["ReleasedToManufacturingDate"])
            {
                ReleasedToManufacturingDate = reader.ReadDateTime();
            }
            ResponsibilityCode = reader.ReadOptimizedInt32();
            if (oFENMEROBitContainers["RestockPct"])
            {
                RestockPct = reader.ReadDouble();
            }
            Room = reader.ReadString();

            if (oFENMEROBitContainers["RoughOpeningHeight"])
            {
                RoughOpeningHeight = reader.ReadSingle();
            }


            if (oFENMEROBitContainers["RoughOpeningWidth"])
            {
                RoughOpeningWidth = reader.ReadSingle();
            }
            SaveToServerOrigNumber = reader.ReadOptimizedInt32();
            SeqID = reader.ReadOptimizedInt32();
            // When drawing data is present, the bytes are stored and m_bHasHadPrimesLoaded is set
            // to true. When the flag is clear that marker is not touched and keeps whatever value
            // it already had.
            if (oFENMEROBitContainers["SerializedDrawingPrimes"])
            {
                SerializedDrawingPrimesNative = reader.ReadByteArray();
                m_bHasHadPrimesLoaded = true;
            }
            Series = reader.ReadString();
            if (oFENMEROBitContainers["ServiceCharge"])
            {
                this.ServiceCharge = reader.ReadDouble();
            }

            if (oFENMEROBitContainers["ShipDate"])
            {
                ShipDate = reader.ReadDateTime();
            }

            // DateInvoiced and DateShipped are the last two entries of the flag list (89 and 90)
            // but are read here, right after ShipDate.
            if (oFENMEROBitContainers["DateInvoiced"])
            {
                DateInvoiced = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["DateShipped"])
            {
                DateShipped = reader.ReadDateTime();
            }
            
            if (oFENMEROBitContainers["ShippingMethodID"])
            {
                ShippingMethodID = reader.ReadGuid();
            }
            if (oFENMEROBitContainers["ShippingVolume"])
            {
                ShippingVolume = reader.ReadSingle();
            }
            if (oFENMEROBitContainers["ShippingZoneID"])
            {
                ShippingZoneID = reader.ReadGuid();
            }
            // SourceLineItem and BackorderSource are read unconditionally with the optimized Guid
            // encoding.
            this.SourceLineItem = reader.ReadOptimizedGuid();
            this.BackorderSource = reader.ReadOptimizedGuid();
            if (oFENMEROBitContainers["SpecialOrderApprovalDate"])
            {
                this.SpecialOrderApprovalDate = reader.ReadDateTime();
            }
            SpecialOrderAttachementFileName = reader.ReadString();
            SpecialOrderAttachmentData = reader.ReadByteArray();
            // ReadObject returns an object that is cast straight to byte[][]. A null passes
            // through the cast, but any other stored type throws InvalidCastException and stops
            // loading with the item partly filled.
            SpecialOrderAttachmentDataMulti = (byte[][])reader.ReadObject();
            SpecialOrderAttachmentFileNameMulti = reader.ReadStringArray();
            SpecialOrderBOM = reader.ReadString();
            SpecialOrderChangesDocument = reader.ReadString();
            SpecialOrderChangesInternalNotes = reader.ReadString();
            SpecialOrderChangesNotApproved = reader.ReadString();
            SpecialOrderCustomField1 = reader.ReadString();
            SpecialOrderCustomField2 = reader.ReadString();

            if (oFENMEROBitContainers["SpecialOrderDate"])
            {
                SpecialOrderDate = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["SpecialOrderEmailSent"])
            {
                SpecialOrderEmailSent = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["SpecialOrderExpireDate"])
            {
                SpecialOrderExpireDate = reader.ReadDateTime();
            }

            SpecialOrderExtraFieldsXml = reader.ReadString();
            SpecialOrderIntegrationData = reader.ReadString();
            SpecialOrderRouting = reader.ReadString();
            SpecialOrderSchedulingType = (SpecialOrderSchedulingTypes)reader.ReadOptimizedInt32();
            specialOrderStatus = (SpecialOrderStatus)reader.ReadOptimizedInt32();
            SpecialOrderStatusID = reader.ReadOptimizedInt32();
            SpecialOrderStatusIDOriginal = reader.ReadOptimizedInt32();
            SpecialOrderWorkStatus = (SpecialOrderWorkStatuses)reader.ReadOptimizedInt32();

            // SpecialUnitDrawingNative is filled only when the SpecialUnitDrawing flag is set. The
            // key leaves off the Native suffix of the member, and the key string is what must
            // match the flag list.
            if (oFENMEROBitContainers["SpecialUnitDrawing"])
            {
                SpecialUnitDrawingNative = reader.ReadByteArray();
            }

            // The start and stop dates for the order, quote and ship windows are each optional on
            // their own, with one flag per date.
            if (oFENMEROBitContainers["StartByDate"])
            {
                StartByDate = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["StartOrderDate"])
            {
                StartOrderDate = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["StartQuoteDate"])
            {
                StartQuoteDate = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["StartShipDate"])
            {
                StartShipDate = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["StopOrderDate"])
            {
                StopOrderDate = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["StopQuoteDate"])
            {
                StopQuoteDate = reader.ReadDateTime();
            }

            if (oFENMEROBitContainers["StopShipDate"])
            {
                StopShipDate = reader.ReadDateTime();
            }

            StopType = (StopTypeEnum)reader.ReadOptimizedInt32();
            TaskID = reader.ReadInt32();

            #region tax fields
            if (oFENMEROBitContainers["Tax1"])
            {
                Tax1 = reader.ReadDouble();
            }

            if (oFENMEROBitContainers["Tax2"])
            {
                Tax2 = reader.ReadDouble();
            }

            if (oFENMEROBitContainers["Tax3"])
            {
                Tax3 = reader.ReadDouble();
            }

            if (oFENMEROBitContainers["Tax4"])
            {
                Tax4 = reader.ReadDouble();
            }
            #endregion tax fields

            // TwoStepExtendedPrice and TwoStepPrice are always read. The two-step markup values
            // between them are optional and read as Single, whereas MarkupAmt and MarkupPct were
            // read as Double.
            TwoStepExtendedPrice = reader.ReadDouble();

            if (oFENMEROBitContainers["TwoStepMarkupAmt"])
            {
                TwoStepMarkupAmt = reader.ReadSingle();
            }

            if (oFENMEROBitContainers["TwoStepMarkupPct"])
            {
                TwoStepMarkupPct = reader.ReadSingle();
            }
            TwoStepPrice = reader.ReadDouble();
            // UnitDrawingHashCheckDigit and UnitDrawingHashCode are read as an integer and then a
            // string, apart from the LineItemHashCode object loaded earlier.
            UnitDrawingHashCheckDigit = reader.ReadInt32();
            UnitDrawingHashCode = reader.ReadString();
            UnitType = reader.ReadString();
            Warehouse = reader.ReadString();

            if (oFENMEROBitContainers["Weight"])
            {
                Weight = reader.ReadSingle();
            }
            // FENMEROHashCodeID is a 16-bit value read with the optimized encoding, the same call
            // used for the version number.
            this.FENMEROHashCodeID = reader.ReadOptimizedInt16();

            if (oFENMEROBitContainers["InstallationCharge"])
            {
                this.InstallationCharge = reader.ReadDouble();
            }

            if (oFENMEROBitContainers["CustomTextField1"])
            {
                this.CustomTextField1 = reader.ReadString();
            }

            // The flag key is TotalSurtaxAmount while the member is TotalSurtaxAmt. The value is
            // read as Decimal, the only Decimal read in this method.
            if (oFENMEROBitContainers["TotalSurtaxAmount"])
            {
                TotalSurtaxAmt = reader.ReadDecimal();
            }
            // DelayedReleaseStatus and the client SKU ID and version are read unconditionally,
            // before the optional ClientSKU object.
            this.DelayedReleaseStatus = (DelayedReleaseStatus)reader.ReadOptimizedInt32();
            this.ClientSKUID = reader.ReadOptimizedInt32();
            ClientSKUVersion = reader.ReadOptimizedInt32();

            if (oFENMEROBitContainers["ClientSKU"])
            {
                // A fresh ClientSKU is created only when its flag is set, and then it fills itself
                // from the reader. When the flag is clear no instance is made and the member keeps
                // its previous value.
                ClientSKU = new StockUnitDescription();
                ClientSKU.LoadBinarySerialization(reader);
            }

            // TouchTimes, Warranties, the installation charges, retentions and held items all load
            // into existing instances from the shared reader, and no flag gates any of them.
            this.TouchTimes.LoadBinarySerialization(reader);
            Warranties.LoadBinarySerialization(reader);
            this.m_sPKGeneratedLineID = reader.ReadString();
            this.UserContext = (UserContexts)reader.ReadOptimizedInt32();
            m_oInstallationCharges.LoadBinarySerialization(reader);
            this.LockType = (LineItemLockType)reader.ReadOptimizedInt32();
            // WorkOrderPricingAdjusted is stored as a plain boolean in the stream rather than
            // through the presence flags, as is SentToBackendSystem further down.
            this.WorkOrderPricingAdjusted = reader.ReadBoolean();
            this.ProductTypeID = reader.ReadInt32();
            m_lRetentions.LoadBinarySerialization(reader);
            m_lHeldItems.LoadBinarySerialization(reader);
            ManufacturingBranchID = reader.ReadOptimizedGuid();
            ShippingBranchID = reader.ReadOptimizedGuid();

            #region taxes
            // The tax code IDs are read here, after the retention and held-item collections, not
            // next to Tax1 to Tax4. Their place is set by the stream order, not by grouping by
            // meaning.
            if (oFENMEROBitContainers["Tax1ClientsTaxCodeID"])
            {
                Tax1ClientsTaxCodeID = reader.ReadOptimizedInt32();
            }

            if (oFENMEROBitContainers["Tax2ClientsTaxCodeID"])
            {
                Tax2ClientsTaxCodeID = reader.ReadOptimizedInt32();
            }

            if (oFENMEROBitContainers["Tax3ClientsTaxCodeID"])
            {
                Tax3ClientsTaxCodeID = reader.ReadOptimizedInt32();
            }

            if (oFENMEROBitContainers["Tax4ClientsTaxCodeID"])
            {
                Tax4ClientsTaxCodeID = reader.ReadOptimizedInt32();
            }
            #endregion taxes

            if (oFENMEROBitContainers["ContractAdjustedQuantity"])
            {
                ContractAdjustedQuantity = reader.ReadDouble();
            }

            // TwoStepCompanyDiscounts and AppliedPromotions load unconditionally. The frame height
            // and width follow, read into their backing members in height-then-width order.
            TwoStepCompanyDiscounts.LoadBinarySerialization(reader);
            AppliedPromotions.LoadBinarySerialization(reader);
            m_fFrameHeight = reader.ReadSingle();
            m_fFrameWidth = reader.ReadSingle();
            PackageName = reader.ReadString();
            PackageNumber = reader.ReadString();
            SentToBackendSystem = reader.ReadBoolean();
            CatalogItemType = reader.ReadString();
            EDIString = reader.ReadString();
            if (oFENMEROBitContainers["TouchQuote"])
            {
                // TouchQuote follows the same pattern as POLineItem: it loads into its existing
                // instance only when flagged.
                TouchQuote.LoadBinarySerialization(reader);
            }
            OriginalOrderNumber = reader.ReadString();
            // SpecialOrderLeadTime is read as a nullable integer, so it can come back as null
            // rather than a number.
            SpecialOrderLeadTime = reader.ReadNullableInt32();
            CustomerPricingOption = (CustomerPricingOptions)reader.ReadOptimizedInt32();
            // BOMXML is the last ordinary field; everything after it belongs to the trailing flag
            // block.
            BOMXML = reader.ReadString();

            #region read bitflag items
            // A second flag collection follows all field data and is the last block this item
            // reads. It is built without a key list, loaded from the reader, and only then passed
            // to ReadBinarySerializationBitFlags.
            var oBitFlagsCont = new FENMEROBitContainerCollection();
            oBitFlagsCont.LoadBinarySerialization(reader);
            ReadBinarySerializationBitFlags(oBitFlagsCont);
            #endregion read bitflag items

            // When CalledFromParent is true, the parent owns the reader and keeps reading after
            // this item, so closing it here would cut off the parent's load. Only a top-level call
            // closes the reader, and an exception thrown earlier leaves the method before this
            // point.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// Builds the presence-flag set that LoadBinarySerialization queries by key. Every key
        /// checked there, such as ShipDate or TotalSurtaxAmount, appears in this list. The trailing
        /// numbers record each entry's position, from 0 to 90, for 91 entries. A new collection is
        /// returned on each call, so separate loads never share flag state.
        /// </summary>
        private FENMEROBitContainerCollection CreateFENMEROBitContainerCollection()
        {
            // Entries are listed in the order of their noted positions. To add an optional value,
            // its key goes here, and a read guarded by the same key goes in
            // LoadBinarySerialization at the point where the writer emits that value.
            return new FENMEROBitContainerCollection(new List<string>() {
                            "CustomerDiscountableAmount"                                            ,   // 0
                            "DealerFreight"                                                         ,   // 1
                            "DealerHandling"                                                        ,   // 2
                            "DealerMarkupAmt"                                                       ,   // 3
                            "DealerMarkupPct"                                                       ,   // 4
                            "DealerMisc"                                                            ,   // 5
                            "DealerQuotePrice"                                                      ,   // 6
                            "DPNegative"                                                            ,   // 7
                            "DPPositive"                                                            ,   // 8
                            "FreightCharge"                                                         ,   // 9
                            "FreightPct"                                                            ,   // 10
                            "JambDepth"                                                             ,   // 11
                            "LaborBucketAmt"                                                        ,   // 12
                            "LaborBucketPct"                                                        ,   // 13
                            "ManufacturerCost"                                                      ,   // 14
                            "ManufacturerExtendedCost"                                              ,   // 15
                            "ManufacturerFreight"                                                   ,   // 16
                            "MarkupAmt"                                                             ,   // 17
                            "MarkupPct"                                                             ,   // 18
                            "MaximumQty"                                                            ,   // 19
                            "OriginalDealerPrice"                                                   ,   // 20
                            "OriginalCustomerPrice"                                                 ,   // 21
                            "OriginalListPrice"                                                     ,   // 22
                            "OriginalManufacturerPrice"                                             ,   // 23
                            "OverriddenDealerPrice"                                                 ,   // 24
                            "PackingCharge"                                                         ,   // 25
                            "POLineItem"                                                            ,   // 26
                            "PriceAdjustmentFactor"                                                 ,   // 27
                            "RoughOpeningHeight"                                                    ,   // 28
                            "RoughOpeningWidth"                                                     ,   // 29
                            "SerializedDrawingPrimes"                                               ,   // 30
                            "ServiceCharge"                                                         ,   // 31
                            "CustomerDeliveryDate"                                                  ,   // 32
                            "ExpectedPurchaseDate"                                                  ,   // 33
                            "ExpectedReleaseToManufacturingDate"                                    ,   // 34
                            "LastRepriceDate"                                                       ,   // 35
                            "PurchaseDate"                                                          ,   // 36
                            "ReasonCodeDate"                                                        ,   // 37
                            "ReleasedToManufacturingDate"                                           ,   // 38
                            "RestockPct"                                                            ,   // 39
                            "ShipDate"                                                              ,   // 40
                            "ShippingMethodID"                                                      ,   // 41
                            "ShippingVolume"                                                        ,   // 42
                            "ShippingZoneID"                                                        ,   // 43
                            "SpecialOrderApprovalDate"                                              ,   // 44
                            "SpecialOrderDate"                                                      ,   // 45
                            "SpecialOrderEmailSent"                                                 ,   // 46
                            "SpecialOrderExpireDate"                                                ,   // 47
                            "SpecialUnitDrawing"                                                    ,   // 48
                            "StartByDate"                                                           ,   // 49
                            "StartOrderDate"                                                        ,   // 50
                            "StartQuoteDate"                                                        ,   // 51
                            "StartShipDate"                                                         ,   // 52
                            "StopOrderDate"                                                         ,   // 53
                            "StopQuoteDate"                                                         ,   // 54
                            "StopShipDate"                                                          ,   // 55
                            "Tax1"                                                                  ,   // 56
                            "Tax2"                                                                  ,   // 57
                            "Tax3"                                                                  ,   // 58
                            "Tax4"                                                                  ,   // 59
                            "TwoStepMarkupAmt"                                                      ,   // 60
                            "TwoStepMarkupPct"                                                      ,   // 61
                            "Weight"                                                                ,   // 62    
                            "OrderDate"                                                             ,   // 63
                            "InstallationCharge"                                                    ,   // 64
                            "CustomTextField1"                                                      ,   // 65
                            "TotalSurtaxAmount"                                                     ,   // 66
                            "PriceChangeType"                                                       ,   // 67
                            "ClientSKU"                                                             ,   // 68 Variable length
                            "UserLinealFeet"                                                        ,   // 69
                            "ProductCodeLocked"                                                     ,   // 70
                            "HiddenLine"                                                            ,   // 71
                            "IndependentCustomerPrice"                                              ,   // 72
                            "Tax1ClientsTaxCodeID"                                                  ,   // 73
                            "Tax2ClientsTaxCodeID"                                                  ,   // 74
                            "Tax3ClientsTaxCodeID"                                                  ,   // 75
                            "Tax4ClientsTaxCodeID"                                                  ,   // 76
                            "Invoiceable"                                                           ,   // 77
                            "ContractAdjustedQuantity"                                              ,   // 78
                            "PKPreFinished"                                                         ,   // 79
                            "ExtendedInstallWarranty"                                               ,   // 80
                            "PKExtendedInstallWarranty"                                             ,   // 81
                            "TouchQuote"                                                            ,   // 82
                            "SpecialOrderGlass"                                                     ,   // 83
                            "SpecialOrderWoodType"                                                  ,   // 84 
                            "SpecialOrderSize"                                                      ,   // 85
                            "SpecialOrderGrilles"                                                   ,   // 86
                            "SpecialOrderAccessory"                                                 ,   // 87
                            "SpecialOrderOther"                                                     ,   // 88
                            "DateInvoiced",																// 89
                            "DateShipped"																// 90
                        });
        }
    }
}
