/*
 * Copies one line item's fields, plus a quote modification time and facts about the line's stored
 * row, into the named parameters of a SqlCommand that the caller has already created. Empty
 * strings, DateTime.MinValue, Guid.Empty and negative codes are treated as unset and usually
 * become DBNull, while long text such as description, room, comment, BOM XML and custom color is
 * compressed with Zip.ZipData before it is bound. Instance settings (UseUnitConfigHashing,
 * UseUnCompressedDescription, AppConfig, RunningFromApplication and the base connection string)
 * decide which parameters are added and how they are typed. Some parameters are left out of the
 * collection entirely rather than set to DBNull, so the set of names varies from call to call. A
 * closing pass turns any remaining null value into DBNull after all parameters are added.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Globalization;
using System.Web;
using System.IO.Compression;
using Newtonsoft.Json;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia;
using System.Linq;
using ResourceSchedulingClassLibrary;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
		#region Private Methods

		private void FillLineItemParameters (SqlCommand cmd, clsLineItem oLI, DateTime quoteLastModified, LineItemExistingData existingData)
		{
			// A null or zero-length hash is sent as NULL. Any other value is bound as fixed-length
			// Char.
			if (oLI.UnitDrawingHashCode != null && oLI.UnitDrawingHashCode.Length > 0)
			{
				cmd.Parameters.Add ("@UnitDrawingHashCode", SqlDbType.Char).Value = oLI.UnitDrawingHashCode;
			}
			else
			{
				cmd.Parameters.Add ("@UnitDrawingHashCode", SqlDbType.Char).Value = DBNull.Value;
			}


			// The check digit is always bound, even when the hash itself was sent as NULL above.
			cmd.Parameters.Add ("@UnitDrawingHashCodeCheckDigit", SqlDbType.Int).Value = oLI.UnitDrawingHashCheckDigit;

			// The drawing bytes are bound as they are, without compression here, and only when
			// UseUnitConfigHashing is false. With hashing on, NULL is sent even if bytes are
			// present.
			if (UseUnitConfigHashing == false && oLI.SerializedDrawingPrimesNative != null && oLI.SerializedDrawingPrimesNative.Length != 0)
				cmd.Parameters.Add ("@UnitDrawingComp", SqlDbType.Image).Value = oLI.SerializedDrawingPrimesNative;
			else
				cmd.Parameters.Add ("@UnitDrawingComp", SqlDbType.Image).Value = DBNull.Value;

			// @BOMXmlComp is added only for NewDrawing configurators when client-side BOM
			// generation is enabled. The AppConfig null check comes first, so the property reads
			// cannot run against a null config. In every other case the parameter is absent from
			// the collection, not NULL.
			if (oLI.ConfiguratorType == ConfiguratorTypes.NewDrawing && AppConfig != null && AppConfig.GenerateBOMOnClientMachine)
			{
				// Inside the enabled case, the BOM is only bound when running from the
				// application, or when external users are also allowed to generate it.
				if (RunningFromApplication || AppConfig.GenerateBOMOnClientMachineForExternalUsers)
				{
					// A non-empty BOM XML string is compressed before binding. Null or empty
					// becomes NULL.
					if (!String.IsNullOrEmpty(oLI.BOMXML))
						cmd.Parameters.Add("@BOMXmlComp", SqlDbType.Image).Value = CommonLibrary.Zip.ZipData(oLI.BOMXML);
					else
						cmd.Parameters.Add("@BOMXmlComp", SqlDbType.Image).Value = DBNull.Value;
				}
			}

			// The compressed description is always bound. The plain @Description copy is added in
			// both branches only when UseUnCompressedDescription is set, so its presence depends
			// on that flag alone.
			if (oLI.Description != null && oLI.Description.Length > 0)
			{
				cmd.Parameters.Add ("@DescriptionComp", SqlDbType.Image).Value = Zip.ZipData (oLI.Description);

				if (UseUnCompressedDescription)
					cmd.Parameters.Add ("@Description", SqlDbType.VarChar).Value = oLI.Description;
			}
			else
			{
				cmd.Parameters.Add ("@DescriptionComp", SqlDbType.Image).Value = DBNull.Value;

				if (UseUnCompressedDescription)
					cmd.Parameters.Add ("@Description", SqlDbType.VarChar).Value = DBNull.Value;
			}

			// Extra data is already a byte array and is bound without further compression. An
			// empty array counts as no data.
			if (oLI.ExtraDataNative != null && oLI.ExtraDataNative.Length != 0)
				cmd.Parameters.Add ("@ExtraDataComp", SqlDbType.Image).Value = oLI.ExtraDataNative;
			else
				cmd.Parameters.Add ("@ExtraDataComp", SqlDbType.Image).Value = DBNull.Value;

			// Flags and status values are converted with Convert.ToInt32 to fit the TinyInt
			// columns. For a bool, this gives 1 for true and 0 for false.
			cmd.Parameters.Add ("@SpecialOrderUnitTiny", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.SpecialOrderUnit);
			cmd.Parameters.Add ("@MarginPreferencesSetTiny", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.MarginPreferencesSet);
			cmd.Parameters.Add ("@CanceledTiny", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.Canceled);

			// This flag alone is converted with Convert.ToByte instead of Convert.ToInt32. That
			// conversion throws OverflowException for values outside 0 to 255.
			cmd.Parameters.Add ("@VendorIndependentCanceled", SqlDbType.TinyInt).Value = Convert.ToByte (oLI.VendorIndependentCanceled);

            cmd.Parameters.Add ("@QuantityCanHaveDecimalTiny", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.QuantityCanHaveDecimal);

            // The quote timestamp is bound as SmallDateTime. SQL Server stores that type to the
            // minute, between the years 1900 and 2079.
            cmd.Parameters.Add("@QuoteLastModified", SqlDbType.SmallDateTime).Value = quoteLastModified;
            cmd.Parameters.Add("@SeqID", SqlDbType.Int).Value = oLI.SeqID;

            // Room text is compressed when present. Null or empty becomes NULL.
            if (oLI.Room != null && oLI.Room.Length > 0)
			{
				cmd.Parameters.Add ("@RoomComp", SqlDbType.Image).Value = Zip.ZipData (oLI.Room);
			}
			else
			{
				cmd.Parameters.Add("@RoomComp", SqlDbType.Image).Value = DBNull.Value;
            }

            cmd.Parameters.Add("@SendToManufacturingTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oLI.SendToManufacturing);
			// DateTime.MinValue means "not set". It also lies outside the SmallDateTime range, so
			// sending it would fail. Each date from here on maps that value to NULL.
			if (oLI.ExpectedReleaseToManufacturingDate != DateTime.MinValue)
				cmd.Parameters.Add ("@ExpectedReleaseToManufacturingDateSmall", SqlDbType.SmallDateTime).Value = oLI.ExpectedReleaseToManufacturingDate;
			else
				cmd.Parameters.Add ("@ExpectedReleaseToManufacturingDateSmall", SqlDbType.SmallDateTime).Value = System.DBNull.Value;

			if (oLI.ReleasedToManufacturingDate != DateTime.MinValue)
				cmd.Parameters.Add ("@ReleasedToManufacturingDateSmall", SqlDbType.SmallDateTime).Value = oLI.ReleasedToManufacturingDate;
			else
				cmd.Parameters.Add ("@ReleasedToManufacturingDateSmall", SqlDbType.SmallDateTime).Value = System.DBNull.Value;

			if (oLI.StartByDate != DateTime.MinValue)
				cmd.Parameters.Add ("@StartByDateSmall", SqlDbType.SmallDateTime).Value = oLI.StartByDate;
			else
				cmd.Parameters.Add ("@StartByDateSmall", SqlDbType.SmallDateTime).Value = System.DBNull.Value;

			if (oLI.ExpectedPurchaseDate != DateTime.MinValue)
				cmd.Parameters.Add ("@ExpectedPurchaseDateSmall", SqlDbType.SmallDateTime).Value = oLI.ExpectedPurchaseDate;
			else
				cmd.Parameters.Add ("@ExpectedPurchaseDateSmall", SqlDbType.SmallDateTime).Value = System.DBNull.Value;

			if (oLI.PurchaseDate != DateTime.MinValue)
				cmd.Parameters.Add ("@PurchaseDateSmall", SqlDbType.SmallDateTime).Value = oLI.PurchaseDate;
			else
				cmd.Parameters.Add ("@PurchaseDateSmall", SqlDbType.SmallDateTime).Value = System.DBNull.Value;

			if (oLI.ShipDate != DateTime.MinValue)
				cmd.Parameters.Add ("@ShipDateSmall", SqlDbType.SmallDateTime).Value = oLI.ShipDate;
			else
				cmd.Parameters.Add ("@ShipDateSmall", SqlDbType.SmallDateTime).Value = System.DBNull.Value;

            // The three override flags are sent as 0 or 1 TinyInt values.
            cmd.Parameters.Add ("@OverrideDealerPriceTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oLI.OverrideDealerPrice);
            cmd.Parameters.Add ("@OverrideDealerDiscountTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oLI.OverrideDealerDiscount);
            cmd.Parameters.Add ("@OverrideCustomerPriceTiny", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.OverrideCustomerPrice);

			cmd.Parameters.Add ("@ZeroPriceTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oLI.ZeroPrice);
			// RushOrder is bound without conversion, unlike the neighboring flags.
			cmd.Parameters.Add ("@RushOrderTiny", SqlDbType.TinyInt).Value = oLI.RushOrder;
			cmd.Parameters.Add ("@NeedsCustomColor", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.NeedsCustomColor);
			cmd.Parameters.Add ("@CustomColorType", SqlDbType.VarChar).Value = oLI.CustomColorType;

			// A custom color is serialized and compressed only when its ID is positive. An ID of 0
			// or below sends NULL.
			if (oLI.CustomColor.ID > 0)
				cmd.Parameters.Add ("@CustomColorComp", SqlDbType.Image).Value = Zip.ZipData (oLI.CustomColor.GetSerialization());
			else
				cmd.Parameters.Add ("@CustomColorComp", SqlDbType.Image).Value = DBNull.Value;

			// LineLevel, ServiceCharge and PricingComplete are bound as they are, with no unset
			// checks.
			cmd.Parameters.Add ("@LineLevel", SqlDbType.TinyInt).Value = oLI.LineLevel;
            cmd.Parameters.Add("@ServiceCharge", SqlDbType.Money).Value = oLI.ServiceCharge;
			cmd.Parameters.Add ("@PricingComplete", SqlDbType.Bit).Value = oLI.PricingComplete;

			if (oLI.ClientSKUID == 0)
			{
				// Race condition where line has been deleted from db, but ClientSKUID is still in the xml (did not persist/save properly?)
				// If the called thinks they need to save a new ClientSKUID based on SKU Number, but the ID match fails, we will not be able to save the line properly. Save a blank instead.
				cmd.Parameters.Add("@ClientSKUID", SqlDbType.Int).Value = DBNull.Value;
				// The version is cleared together with the ID, so a NULL SKU ID is never paired
				// with a stale version.
				cmd.Parameters.Add("@ClientSKUVersion", SqlDbType.Int).Value = DBNull.Value;
			}
			else
			{
				// When an ID is present, its version is sent alongside it from the same line item.
				cmd.Parameters.Add("@ClientSKUID", SqlDbType.Int).Value = oLI.ClientSKUID;
				cmd.Parameters.Add("@ClientSKUVersion", SqlDbType.Int).Value = oLI.ClientSKUVersion;
			}

			// @OrderDate has no NULL branch. When the date is unset, the parameter is simply not
			// added.
			if (oLI.OrderDate != DateTime.MinValue)
				cmd.Parameters.Add ("@OrderDate", SqlDbType.SmallDateTime).Value = oLI.OrderDate;
			// These pricing, lock and quantity values have no unset sentinel. Zero is sent as 0.
			cmd.Parameters.Add ("@TaskID", SqlDbType.Int).Value = oLI.TaskID;
			cmd.Parameters.Add ("@CustomerListPriceService", SqlDbType.Float).Value = oLI.CustomerListPriceService;
			cmd.Parameters.Add ("@DealerQuotePriceLocked", SqlDbType.Bit).Value = oLI.DealerQuotePriceLocked;
			cmd.Parameters.Add ("@CustomerListPriceLocked", SqlDbType.Bit).Value = oLI.CustomerListPriceLocked;
			cmd.Parameters.Add ("@DealerPriceLocked", SqlDbType.Bit).Value = oLI.DealerPriceLocked;
			cmd.Parameters.Add ("@CustomerPriceLocked", SqlDbType.Bit).Value = oLI.CustomerPriceLocked;
			cmd.Parameters.Add ("@DealerQuotePrice", SqlDbType.Float).Value = oLI.DealerQuotePrice;
			cmd.Parameters.Add ("@ManufacturerPricingLocked", SqlDbType.Bit).Value = oLI.ManufacturerPricingLocked;
			cmd.Parameters.Add ("@Quantity", SqlDbType.Float).Value = oLI.Quantity;
			cmd.Parameters.Add ("@LineItemQuantity", SqlDbType.Float).Value = oLI.LineItemQuantity;
			cmd.Parameters.Add ("@PackingCharge", SqlDbType.Money).Value = oLI.PackingCharge;

			// The custom line name is read from the TouchQuote sub-object. Null or empty becomes
			// NULL.
			if (!String.IsNullOrEmpty (oLI.TouchQuote.CustomLineName))
				cmd.Parameters.Add ("@CustomLineName", SqlDbType.VarChar).Value = oLI.TouchQuote.CustomLineName;
			else
				cmd.Parameters.Add ("@CustomLineName", SqlDbType.VarChar).Value = DBNull.Value;

			// Unlike most dates here, LastRepriceDate is typed DateTime, so seconds are kept
			// instead of rounded to the minute.
			if (oLI.LastRepriceDate != DateTime.MinValue)
				cmd.Parameters.Add ("@LastRepriceDate", SqlDbType.DateTime).Value = oLI.LastRepriceDate;
			else
				cmd.Parameters.Add ("@LastRepriceDate", SqlDbType.DateTime).Value = DBNull.Value;

			// Comment text is compressed and sent as Image data, the same way as description and
			// room.
			if (oLI.Comment != null && oLI.Comment.Length > 0)
			{
				cmd.Parameters.Add ("@Comment", SqlDbType.Image).Value = Zip.ZipData (oLI.Comment);
			}
			else
			{
				cmd.Parameters.Add ("@Comment", SqlDbType.Image).Value = DBNull.Value;
            }

            // Unset revision date maps to NULL, using the same MinValue rule as the other dates.
            if (oLI.LastRevisionDate != DateTime.MinValue)
                cmd.Parameters.Add("@LastRevisionDate", SqlDbType.SmallDateTime).Value = oLI.LastRevisionDate;
            else
                cmd.Parameters.Add("@LastRevisionDate", SqlDbType.SmallDateTime).Value = DBNull.Value;

            cmd.Parameters.Add("@IsPKGenerated", SqlDbType.TinyInt).Value = Convert.ToInt32(oLI.IsPKGenerated);

            // For these integer codes a negative value means "unset". For example, -1 sends NULL,
            // while 0 is a real value and is sent as 0.
            if (oLI.CustomLineType >= 0)
                cmd.Parameters.Add("@CustomLineType", SqlDbType.Int).Value = oLI.CustomLineType;
            else
                cmd.Parameters.Add("@CustomLineType", SqlDbType.Int).Value = DBNull.Value;

            if (oLI.PartNumber >= 0)
                cmd.Parameters.Add("@PartNumber", SqlDbType.Int).Value = oLI.PartNumber;
            else
                cmd.Parameters.Add("@PartNumber", SqlDbType.Int).Value = DBNull.Value;

            if (oLI.ProductTypeID >= 0)
                cmd.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = oLI.ProductTypeID;
            else
                cmd.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = DBNull.Value;

            // ProjectName and PONumber take their SqlDbType from
            // DetermineI18NStatus.GetVarCharType for the current connection string. The other text
            // parameters are fixed as VarChar.
            if (!String.IsNullOrEmpty(oLI.ProjectName))
                cmd.Parameters.Add("@ProjectName", DetermineI18NStatus.GetVarCharType(base.ConnectionString)).Value = oLI.ProjectName;
            else
                cmd.Parameters.Add("@ProjectName", DetermineI18NStatus.GetVarCharType(base.ConnectionString)).Value = DBNull.Value;
            if (!String.IsNullOrEmpty (oLI.PONumber))
                cmd.Parameters.Add ("@PONumber", DetermineI18NStatus.GetVarCharType (base.ConnectionString)).Value = oLI.PONumber;
            else
                cmd.Parameters.Add ("@PONumber", DetermineI18NStatus.GetVarCharType (base.ConnectionString)).Value = DBNull.Value;
			// CPRNumber keeps plain VarChar. Null or empty becomes NULL.
			if (!String.IsNullOrEmpty (oLI.CPRNumber))
				cmd.Parameters.Add ("@CPRNumber", SqlDbType.VarChar).Value = oLI.CPRNumber;
			else
				cmd.Parameters.Add ("@CPRNumber", SqlDbType.VarChar).Value = DBNull.Value;

			// An unset customer delivery date becomes NULL.
			if (oLI.CustomerDeliveryDate != DateTime.MinValue)
                cmd.Parameters.Add("@CustomerDeliveryDate", SqlDbType.SmallDateTime).Value = oLI.CustomerDeliveryDate;
			else
				cmd.Parameters.Add("@CustomerDeliveryDate", SqlDbType.SmallDateTime).Value = DBNull.Value;

			// Installable, OSMCount and InstallationCharge are always bound.
			cmd.Parameters.Add("@Installable", SqlDbType.TinyInt).Value = Convert.ToInt32(oLI.Installable);
			cmd.Parameters.Add("@OSMCount", SqlDbType.Int).Value = oLI.OSMCount;
			cmd.Parameters.Add("@InstallationCharge", SqlDbType.Money).Value = oLI.InstallationCharge;
            
            // Only a true value is stored. A false IsDoor is sent as NULL, not 0, and IsScreen
            // below follows the same rule.
            if(oLI.IsDoor == true)
                cmd.Parameters.Add("@IsDoor", SqlDbType.Bit).Value = oLI.IsDoor;
            else
                cmd.Parameters.Add("@IsDoor", SqlDbType.Bit).Value = DBNull.Value;

            if (oLI.IsScreen == true)
                cmd.Parameters.Add("@IsScreen", SqlDbType.Bit).Value = oLI.IsScreen;
            else
                cmd.Parameters.Add("@IsScreen", SqlDbType.Bit).Value = DBNull.Value;

            // A line that is not a delayed-release item stores NULL. Every other status is sent as
            // its integer value.
            if (oLI.DelayedReleaseStatus == DelayedReleaseStatus.NotDelayedReleaseItem)
                cmd.Parameters.Add ("@DelayedReleaseStatus", SqlDbType.TinyInt).Value = DBNull.Value;
            else
			    cmd.Parameters.Add ("@DelayedReleaseStatus", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.DelayedReleaseStatus);

			// specialOrderStatus is converted to int, while the status ID beside it is bound as
			// is.
			cmd.Parameters.Add ("@SpecialOrderStatus", SqlDbType.Int).Value = Convert.ToInt32 (oLI.specialOrderStatus);
			cmd.Parameters.Add ("@SpecialOrderStatusID", SqlDbType.Int).Value = oLI.SpecialOrderStatusID;
			cmd.Parameters.Add ("@ProductCode", SqlDbType.VarChar).Value = oLI.ProductCode;

			// Guid.Empty means no shipping method or zone, and is sent as NULL.
			if (oLI.ShippingMethodID != Guid.Empty)
				cmd.Parameters.Add ("@ShippingMethodID", SqlDbType.UniqueIdentifier).Value = oLI.ShippingMethodID;
			else
				cmd.Parameters.Add ("@ShippingMethodID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;

			if (oLI.ShippingZoneID != Guid.Empty)
				cmd.Parameters.Add ("@ShippingZoneID", SqlDbType.UniqueIdentifier).Value = oLI.ShippingZoneID;
			else
				cmd.Parameters.Add ("@ShippingZoneID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;

			// Series is capped at 75 characters, and the shortened value is written back into oLI.
			// For example, an 80-character series is stored, and left on the object, as its first
			// 75 characters.
			if (oLI.Series != null && oLI.Series.Length > 0)
			{
				if (oLI.Series.Length > 75)
				{
					oLI.Series = oLI.Series.Substring (0, 75);
				}
				cmd.Parameters.Add ("@Series", SqlDbType.VarChar).Value = oLI.Series;
			}
			else
			{
				cmd.Parameters.Add ("@Series", SqlDbType.VarChar).Value = DBNull.Value;
			}

			// Family and UnitType send NULL when null or empty. Otherwise they are bound untrimmed
			// and at full length.
			if (oLI.Family != null && oLI.Family.Length > 0)
            {
                cmd.Parameters.Add("@Family", SqlDbType.VarChar).Value = oLI.Family;
            }
            else
            {
                cmd.Parameters.Add("@Family", SqlDbType.VarChar).Value = DBNull.Value;
            }

			if (oLI.UnitType != null && oLI.UnitType.Length > 0)
            {
                cmd.Parameters.Add("@UnitType", SqlDbType.VarChar).Value = oLI.UnitType;
            }
            else
            {
                cmd.Parameters.Add("@UnitType", SqlDbType.VarChar).Value = DBNull.Value;
            }

			// ShippingVolume and ConfigurationStatus have no unset check.
			cmd.Parameters.Add ("@ShippingVolume", SqlDbType.Float).Value = oLI.ShippingVolume;
			cmd.Parameters.Add ("@ConfigurationStatus", SqlDbType.Int).Value = oLI.ConfigurationStatus;

			// Warehouse and Category1 through Category5 all use the same rule: null or empty
			// becomes NULL.
			if (oLI.Warehouse != null && oLI.Warehouse.Length > 0)
				cmd.Parameters.Add ("@Warehouse", SqlDbType.VarChar).Value = oLI.Warehouse;
			else
				cmd.Parameters.Add ("@Warehouse", SqlDbType.VarChar).Value = DBNull.Value;


			if (oLI.Category1!= null && oLI.Category1.Length > 0)
			{
				cmd.Parameters.Add ("@Category1", SqlDbType.VarChar).Value = oLI.Category1;
			}
			else
			{
				cmd.Parameters.Add ("@Category1", SqlDbType.VarChar).Value = DBNull.Value;
			}

			cmd.Parameters.Add ("@CustomerListPrice", SqlDbType.Float).Value = oLI.CustomerListPrice;

			// Only a positive discountable amount is stored. Both 0 and negative amounts become
			// NULL.
			if(oLI.CustomerDiscountableAmount > 0)
				cmd.Parameters.Add ("@CustomerDiscountableAmount", SqlDbType.Float).Value = oLI.CustomerDiscountableAmount;
			else
				cmd.Parameters.Add("@CustomerDiscountableAmount", SqlDbType.Float).Value = DBNull.Value;

			if (oLI.Category2!= null && oLI.Category2.Length > 0)
			{
				cmd.Parameters.Add ("@Category2", SqlDbType.VarChar).Value = oLI.Category2;
			}
			else
			{
				cmd.Parameters.Add ("@Category2", SqlDbType.VarChar).Value = DBNull.Value;
			}

			if (oLI.Category3!= null && oLI.Category3.Length > 0)
			{
				cmd.Parameters.Add ("@Category3", SqlDbType.VarChar).Value = oLI.Category3;
			}
			else
			{
				cmd.Parameters.Add ("@Category3", SqlDbType.VarChar).Value = DBNull.Value;
			}

			if (oLI.Category4!= null && oLI.Category4.Length > 0)
			{
				cmd.Parameters.Add ("@Category4", SqlDbType.VarChar).Value = oLI.Category4;
			}
			else
			{
				cmd.Parameters.Add ("@Category4", SqlDbType.VarChar).Value = DBNull.Value;
			}

			if (oLI.Category5!= null && oLI.Category5.Length > 0)
			{
				cmd.Parameters.Add ("@Category5", SqlDbType.VarChar).Value = oLI.Category5;
			}
			else
			{
				cmd.Parameters.Add ("@Category5", SqlDbType.VarChar).Value = DBNull.Value;
			}

			// The blank test trims, but the stored value does not. For example, "   " sends NULL,
			// while " A1 " is sent as " A1 " with its spaces.
			if (oLI.IntegrationID != null && oLI.IntegrationID.Trim().Length > 0)
				cmd.Parameters.Add ("@IntegrationID", SqlDbType.VarChar).Value = oLI.IntegrationID;
			else
				cmd.Parameters.Add ("@IntegrationID", SqlDbType.VarChar).Value = DBNull.Value;

			// These freight, markup, tax, labor and price values are bound directly. Zero is a
			// stored value, not NULL.
			cmd.Parameters.Add ("@Weight", SqlDbType.Float).Value = oLI.Weight;
			cmd.Parameters.Add ("@DealerFreight", SqlDbType.Float).Value = oLI.DealerFreight;
			cmd.Parameters.Add ("@DealerHandling", SqlDbType.Float).Value = oLI.DealerHandling;
			cmd.Parameters.Add ("@DealerMisc", SqlDbType.Float).Value = oLI.DealerMisc;
			cmd.Parameters.Add ("@LineNumber", SqlDbType.Int).Value = oLI.Number;
			cmd.Parameters.Add ("@PurchasingLeadTime", SqlDbType.Int).Value = oLI.PurchasingLeadTime;
			cmd.Parameters.Add ("@MarkupPct", SqlDbType.Float).Value = oLI.MarkupPct;
			cmd.Parameters.Add ("@MarkupAmt", SqlDbType.Money).Value = oLI.MarkupAmt;
			cmd.Parameters.Add ("@DealerMarkupPct", SqlDbType.Float).Value = oLI.DealerMarkupPct;
			cmd.Parameters.Add ("@DealerMarkupAmt", SqlDbType.Money).Value = oLI.DealerMarkupAmt;
			cmd.Parameters.Add("@TwoStepMarkupAmt", SqlDbType.Money).Value = Convert.ToDouble(oLI.TwoStepMarkupAmt.ToString());
			cmd.Parameters.Add("@TwoStepMarkupPct", SqlDbType.Float).Value = Convert.ToDouble(oLI.TwoStepMarkupPct.ToString());
			cmd.Parameters.Add ("@FreightCharge", SqlDbType.Money).Value = oLI.FreightCharge;
			cmd.Parameters.Add ("@Tax1", SqlDbType.Float).Value = oLI.Tax1;
			cmd.Parameters.Add ("@Tax2", SqlDbType.Float).Value = oLI.Tax2;
			cmd.Parameters.Add ("@ManufacturerFreight", SqlDbType.Money).Value = oLI.ManufacturerFreight;
			cmd.Parameters.Add ("@Tax3", SqlDbType.Float).Value = oLI.Tax3;
			cmd.Parameters.Add ("@Tax4", SqlDbType.Float).Value = oLI.Tax4;
			cmd.Parameters.Add ("@FreightPct", SqlDbType.Float).Value = oLI.FreightPct;
			cmd.Parameters.Add ("@LaborBucketAmt", SqlDbType.Money).Value = oLI.LaborBucketAmt;
			cmd.Parameters.Add ("@LaborBucketPct", SqlDbType.Float).Value = oLI.LaborBucketPct;
			// The taxable flags go to Int columns as 0 or 1.
			cmd.Parameters.Add ("@LaborTaxable", SqlDbType.Int).Value = Convert.ToInt32 (oLI.LaborTaxable);
			cmd.Parameters.Add ("@FreightTaxable", SqlDbType.Int).Value = Convert.ToInt32 (oLI.FreightTaxable);
			cmd.Parameters.Add ("@ListPrice", SqlDbType.Money).Value = oLI.ListPrice;
			cmd.Parameters.Add ("@OriginalDealerPrice", SqlDbType.Float).Value = oLI.OriginalDealerPrice;
			cmd.Parameters.Add ("@OverriddenDealerPrice", SqlDbType.Float).Value = oLI.OverriddenDealerPrice;
			cmd.Parameters.Add ("@ApplyDiscToOverriddenDealerPrice", SqlDbType.Bit).Value = oLI.ApplyDiscToOverriddenDealerPrice;
			cmd.Parameters.Add ("@OriginalListPrice", SqlDbType.Float).Value = oLI.OriginalListPrice;
			cmd.Parameters.Add ("@OriginalManufacturerPrice", SqlDbType.Float).Value = oLI.OriginalManufacturerPrice;
			// i numbers the extra-field parameters from 1 up. With three extra fields, for
			// example, @Field1, @Field2 and @Field3 are added, so the number of parameters follows
			// the list's length.
			int i = 1;

			foreach (String s in oLI.ExtraFields)
			{
				// A null entry is added with a null value here, and the closing loop later turns
				// it into DBNull.
				cmd.Parameters.Add ("@Field" + i.ToString(), SqlDbType.VarChar).Value = s;
				i++;
			}

			// These price, cost, configurator and status values are bound without unset checks.
			cmd.Parameters.Add ("@CategoryCode", SqlDbType.VarChar).Value = oLI.CategoryCode;
            cmd.Parameters.Add ("@DealerPrice", SqlDbType.Money).Value = oLI.DealerPrice;
            cmd.Parameters.Add("@DealerExtendedPrice", SqlDbType.Money).Value = oLI.DealerExtendedPrice;
            cmd.Parameters.Add("@TwoStepPrice", SqlDbType.Money).Value = oLI.TwoStepPrice;
            cmd.Parameters.Add("@TwoStepExtendedPrice", SqlDbType.Money).Value = oLI.TwoStepExtendedPrice;
            cmd.Parameters.Add ("@CustomerExtendedPrice", SqlDbType.Money).Value = oLI.CustomerExtendedPrice;
			cmd.Parameters.Add ("@CustomerPrice", SqlDbType.Money).Value = oLI.CustomerPrice;
			cmd.Parameters.Add ("@ManufacturerExtendedPrice", SqlDbType.Money).Value = oLI.ManufacturerExtendedPrice;
			cmd.Parameters.Add ("@ManufacturerPrice", SqlDbType.Money).Value = oLI.ManufacturerPrice;
			cmd.Parameters.Add ("@ManufacturerExtendedCost", SqlDbType.Float).Value = oLI.ManufacturerExtendedCost;
			cmd.Parameters.Add ("@ManufacturerCost", SqlDbType.Float).Value = oLI.ManufacturerCost;
			cmd.Parameters.Add ("@ConfiguratorID", SqlDbType.UniqueIdentifier).Value = oLI.ConfiguratorID;
			cmd.Parameters.Add ("@ConfiguratorType", SqlDbType.Int).Value = oLI.ConfiguratorType;
			cmd.Parameters.Add ("@LineItemOrder", SqlDbType.Int).Value = oLI.LineItemOrder;
			cmd.Parameters.Add ("@LeadTime", SqlDbType.Int).Value = oLI.LeadTime;
			cmd.Parameters.Add ("@PurchasingStatus", SqlDbType.Int).Value = oLI.PurchasingStatus;
			// @ManufacturingStatus is added only for a line that does not exist yet, is Approved
			// and is not canceled. In every other case the parameter is absent from the
			// collection.
			if (!(existingData.LineExists) && oLI.ManufacturingStatus == (int) ManufacturingStatus.Approved && oLI.Canceled == CanceledStatus.False)
			{
				cmd.Parameters.Add ("@ManufacturingStatus", SqlDbType.Int).Value = oLI.ManufacturingStatus;
			}
			// PriceAdjustmentFactor is bound unchanged under the name @PriceAdjustmentPct, with no
			// scaling.
			cmd.Parameters.Add ("@PriceAdjustmentPct", SqlDbType.Float).Value = oLI.PriceAdjustmentFactor;
			// Guid.Empty means no price change type, and is sent as NULL.
			if (oLI.PriceChangeType == Guid.Empty)
				cmd.Parameters.Add ("@PriceChangeType", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
			else
				cmd.Parameters.Add ("@PriceChangeType", SqlDbType.UniqueIdentifier).Value = oLI.PriceChangeType;
			// Reason and responsibility codes use negative values as "unset". The reason date uses
			// DateTime.MinValue, and is typed DateTime.
			if (oLI.ReasonCode >= 0)
				cmd.Parameters.Add ("@ReasonCode", SqlDbType.Int).Value = oLI.ReasonCode;
			else
				cmd.Parameters.Add ("@ReasonCode", SqlDbType.Int).Value = DBNull.Value;
			if (oLI.ReasonCodeDate != DateTime.MinValue)
				cmd.Parameters.Add ("@ReasonCodeDate", SqlDbType.DateTime).Value = oLI.ReasonCodeDate;
			else
				cmd.Parameters.Add ("@ReasonCodeDate", SqlDbType.DateTime).Value = DBNull.Value;
			if (oLI.ResponsibilityCode >= 0)
				cmd.Parameters.Add ("@ResponsibilityCode", SqlDbType.Int).Value = oLI.ResponsibilityCode;
			else
				cmd.Parameters.Add ("@ResponsibilityCode", SqlDbType.Int).Value = DBNull.Value;
			// The reference numbers, GLCode and RestockPct are bound as they are. Any null string
			// among them is fixed by the closing loop.
			cmd.Parameters.Add ("@RefItemNum", SqlDbType.VarChar).Value = oLI.RefItemNum;
			cmd.Parameters.Add ("@RefOrderNum", SqlDbType.VarChar).Value = oLI.RefOrderNum;
			cmd.Parameters.Add ("@RefSequenceNum", SqlDbType.VarChar).Value = oLI.RefSequenceNum;
			cmd.Parameters.Add ("@RefSpacerNum", SqlDbType.VarChar).Value = oLI.RefSpacerNum;
			cmd.Parameters.Add ("@GLCode", SqlDbType.VarChar).Value = oLI.GLCode;
			cmd.Parameters.Add ("@RestockPct", SqlDbType.Float).Value = oLI.RestockPct;
			// Guid.Empty means no source line or backorder source, and is sent as NULL.
			if (oLI.SourceLineItem != System.Guid.Empty)
				cmd.Parameters.Add ("@SourceLineItem", SqlDbType.UniqueIdentifier).Value = oLI.SourceLineItem;
			else
				cmd.Parameters.Add ("@SourceLineItem", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
			if (oLI.BackorderSource != System.Guid.Empty)
				cmd.Parameters.Add ("@BackorderSource", SqlDbType.UniqueIdentifier).Value = oLI.BackorderSource;
			else
				cmd.Parameters.Add ("@BackorderSource", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
			// AssemblyType and Deleted are converted to int for TinyInt columns.
			cmd.Parameters.Add ("@AssemblyType", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.AssemblyType);
			cmd.Parameters.Add ("@DPPositive", SqlDbType.Float).Value = oLI.DPPositive;
			cmd.Parameters.Add ("@DPNegative", SqlDbType.Float).Value = oLI.DPNegative;
			cmd.Parameters.Add ("@Deleted", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.Deleted);
			cmd.Parameters.Add ("@MaximumQty", SqlDbType.Float).Value = oLI.MaximumQty;
			cmd.Parameters.Add ("@PKNotes", SqlDbType.Text).Value = oLI.PKNotes;
			cmd.Parameters.Add ("@DealerTaxable", SqlDbType.Bit).Value = oLI.DealerIsTaxable;
			cmd.Parameters.Add ("@DealerTaxableLocked", SqlDbType.Bit).Value = oLI.DealerTaxableLocked;
			// The customer-side lock and taxable flags go to the unprefixed @TaxableLocked and
			// @Taxable names.
			cmd.Parameters.Add ("@TaxableLocked", SqlDbType.Bit).Value = oLI.CustomerTaxableLocked;
            cmd.Parameters.Add("@JambDepth", SqlDbType.Float).Value = oLI.JambDepth;
			cmd.Parameters.Add ("@Taxable", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.CustomerIsTaxable);
			cmd.Parameters.Add ("@Discountable", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.Discountable);
			cmd.Parameters.Add ("@Commissionable", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.Commissionable);
			// PreFinished is stored as a 0 or 1 TinyInt, while the rough-opening sizes and jamb
			// depth text are bound directly.
			cmd.Parameters.Add ("@PreFinished", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.PreFinished);
			cmd.Parameters.Add ("@RoughOpeningWidth", SqlDbType.Float).Value = oLI.RoughOpeningWidth;
			cmd.Parameters.Add ("@RoughOpeningHeight", SqlDbType.Float).Value = oLI.RoughOpeningHeight;
			cmd.Parameters.Add ("@JambDepthText", SqlDbType.VarChar).Value = oLI.JambDepthText;
			// The generated line ID is sent as NULL when null or empty.
			if (!String.IsNullOrEmpty (oLI.PKGeneratedLineID))
				cmd.Parameters.Add ("@PKGeneratedLineID", SqlDbType.VarChar).Value = oLI.PKGeneratedLineID;
			else
				cmd.Parameters.Add ("@PKGeneratedLineID", SqlDbType.VarChar).Value = DBNull.Value;
			// Empty branch Guids are sent as NULL.
			if (oLI.ManufacturingBranchID != Guid.Empty)
				cmd.Parameters.Add ("@ManufacturingBranchID", SqlDbType.UniqueIdentifier).Value = oLI.ManufacturingBranchID;
			else
				cmd.Parameters.Add ("@ManufacturingBranchID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
			if (oLI.ShippingBranchID != Guid.Empty)
				cmd.Parameters.Add ("@ShippingBranchID", SqlDbType.UniqueIdentifier).Value = oLI.ShippingBranchID;
			else
				cmd.Parameters.Add ("@ShippingBranchID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
			cmd.Parameters.Add ("@CustomTextField1", SqlDbType.VarChar).Value = oLI.CustomTextField1;
			// @CreatedByInternalUser is added only when the stored value is unknown or false. Once
			// the row holds true, the parameter is left out. For example, stored true omits it,
			// while stored null or false sends the line item's value.
			if (!existingData.CreatedByInternalUser.HasValue || !existingData.CreatedByInternalUser.Value)
				cmd.Parameters.Add ("@CreatedByInternalUser", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.CreatedByInternalUser);
			cmd.Parameters.Add ("@IsManagedAccessory", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.IsManagedAccessory);
			cmd.Parameters.Add ("@ManagedAccessoryCode", SqlDbType.VarChar).Value = oLI.ManagedAccessoryCode;
			cmd.Parameters.Add ("@CanHaveServiceCharge", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.CanHaveServiceCharge);
			cmd.Parameters.Add ("@BackOrderTiny", SqlDbType.TinyInt).Value = Convert.ToInt32 (oLI.Backordered);
			// Unlike description, DescriptionXML is stored uncompressed as Text. Null or empty
			// becomes NULL.
			if (oLI.DescriptionXML != null && oLI.DescriptionXML.Length > 0)
				cmd.Parameters.Add ("@DescriptionXML", SqlDbType.Text).Value = oLI.DescriptionXML;
			else
				cmd.Parameters.Add ("@DescriptionXML", SqlDbType.Text).Value = DBNull.Value;

			cmd.Parameters.Add ("@ManufacturingNotRequired", SqlDbType.Bit).Value = oLI.ManufacturingNotRequired;
			cmd.Parameters.Add ("@PKCustomSetupCharge", SqlDbType.Bit).Value = oLI.HasPKCustomSetupCharge;

			cmd.Parameters.Add ("@UseLinealFeet", SqlDbType.Bit).Value = oLI.UseLinealFeet;

            // LockType is cast straight to int for the TinyInt column.
            cmd.Parameters.Add("@LockType", SqlDbType.TinyInt).Value = (int)oLI.LockType;

			// These flags and tax code IDs are bound without conversion or unset checks.
			cmd.Parameters.Add ("@UserContext", SqlDbType.TinyInt).Value = oLI.UserContext;
			cmd.Parameters.Add ("@ProductCodeLocked", SqlDbType.Bit).Value = oLI.ProductCodeLocked;
			cmd.Parameters.Add ("@HiddenLine", SqlDbType.Bit).Value = oLI.HiddenLine;
			cmd.Parameters.Add ("@IndependentCustomerPrice", SqlDbType.Bit).Value = oLI.IndependentCustomerPrice;
			cmd.Parameters.Add ("@Tax1ClientsTaxCodeID", SqlDbType.Int).Value = oLI.Tax1ClientsTaxCodeID;
			cmd.Parameters.Add ("@Tax2ClientsTaxCodeID", SqlDbType.Int).Value = oLI.Tax2ClientsTaxCodeID;
			cmd.Parameters.Add ("@Tax3ClientsTaxCodeID", SqlDbType.Int).Value = oLI.Tax3ClientsTaxCodeID;
			cmd.Parameters.Add ("@Tax4ClientsTaxCodeID", SqlDbType.Int).Value = oLI.Tax4ClientsTaxCodeID;
			cmd.Parameters.Add ("@PrintSupp", SqlDbType.Bit).Value = oLI.PrintSuppressFlag;
			cmd.Parameters.Add ("@ContractAdjustedQuantity", SqlDbType.Float).Value = oLI.ContractAdjustedQuantity;
			cmd.Parameters.Add ("@PKPreFinished", SqlDbType.Bit).Value = oLI.PKPreFinished;

			// PackageNumber and PackageName send NULL when null or empty.
			if (!String.IsNullOrEmpty (oLI.PackageNumber))
				cmd.Parameters.Add ("@PackageNumber", SqlDbType.VarChar).Value = oLI.PackageNumber;
			else
				cmd.Parameters.Add ("@PackageNumber", SqlDbType.VarChar).Value = DBNull.Value;
			if (!String.IsNullOrEmpty (oLI.PackageName))
				cmd.Parameters.Add ("@PackageName", SqlDbType.VarChar).Value = oLI.PackageName;
			else
				cmd.Parameters.Add ("@PackageName", SqlDbType.VarChar).Value = DBNull.Value;

			cmd.Parameters.Add ("@SentToBackendSystem", SqlDbType.Bit).Value = oLI.SentToBackendSystem;
			cmd.Parameters.Add ("@OriginalCustomerPrice", SqlDbType.Money).Value = oLI.OriginalCustomerPrice;

			// A frame height or width of 0 leaves the parameter out of the collection entirely,
			// rather than sending NULL.
			if (oLI.FrameHeight != 0)
				cmd.Parameters.Add ("@FrameHeight", SqlDbType.Float).Value = oLI.FrameHeight;
			if (oLI.FrameWidth != 0)
				cmd.Parameters.Add ("@FrameWidth", SqlDbType.Float).Value = oLI.FrameWidth;

			// The warranty, remake and pricing-option values are bound as they are. A null
			// OriginalOrderNumber is handled by the loop below.
			cmd.Parameters.Add ("@ExtendedInstallWarranty", SqlDbType.Bit).Value = oLI.ExtendedInstallWarranty;
			cmd.Parameters.Add ("@PKExtendedInstallWarranty", SqlDbType.Bit).Value = oLI.PKExtendedInstallWarranty;
			cmd.Parameters.Add ("@IsRemake", SqlDbType.Bit).Value = oLI.IsRemake;
			cmd.Parameters.Add ("@OriginalOrderNumber", SqlDbType.VarChar).Value = oLI.OriginalOrderNumber;
			cmd.Parameters.Add ("@CustomerPricingOption", SqlDbType.TinyInt).Value = oLI.CustomerPricingOption;

			// SqlClient treats a parameter whose Value is null as not supplied. This pass
			// therefore replaces every null that slipped through, such as a null ProductCode,
			// ExtraFields entry or CustomTextField1, with DBNull. It must run after all parameters
			// are added.
			foreach(SqlParameter parameter in cmd.Parameters)
			{
				if(parameter.Value == null)
				{
					parameter.Value = DBNull.Value;
				}
			}
		}

		#endregion Private Methods
	}
}
