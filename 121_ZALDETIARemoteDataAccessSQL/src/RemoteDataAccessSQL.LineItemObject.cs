/*
 * Loads one line item from the current row of a SQL Server data reader into an existing
 * clsLineItem, as part of the RemoteDataAccessSQL partial class. FillLineItemObject walks the row
 * strictly by column position, converting each non-null value and assigning it to one property.
 * Null columns mostly leave the property as it was, though a few get explicit defaults. Many text
 * and binary columns are stored compressed and are expanded through Zip before assignment, and the
 * integration data column is also normalised. The caller must have moved the reader to a row whose
 * columns come in exactly the order read here, and it learns through a ref flag whether the
 * drawing column was empty.
 */
using System;
using System.Collections;
using System.Web;
using System.Xml;
using System.Data.Common;
using System.Data.SqlClient;
using System.IO;
using System.Drawing;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Runtime.Caching;
using Newtonsoft.Json;
using ZALDETIA.RemoteDataAccessSQL;

namespace ZALDETIA.RemoteDataAccessSQL

{
    public partial class RemoteDataAccessSQL : IDataAccess.ARemoteDataAccessSQL
	{
		/// <summary>
		/// Reads the reader's current row without calling Read, so positioning the reader is the
		/// caller's job. oLI must already exist; it is modified in place and nothing is returned.
		/// bCheckUnitDrawingTable is only ever set to true, when the drawing column is null, and
		/// otherwise keeps the value the caller passed in. A caller that reuses one variable across
		/// rows therefore keeps a true from an earlier row. Any failure while reading or converting
		/// is rethrown as a general Exception with the original kept as InnerException.
		/// </summary>
		private void FillLineItemObject(clsLineItem oLI, SqlDataReader myReader, ref bool bCheckUnitDrawingTable)
		{
			// Running column ordinal: each read uses the current value and then advances it by
			// one, so the first column is 0, the second 1, and so on. Each property's column is
			// fixed by how many reads come before it. Inserting, removing or reordering a read
			// here shifts every later property onto the wrong column unless the query's select
			// list changes in the same way.
			int intField = 0;
			try
			{
				// oTemp holds each raw column value and is compared against DBNull.Value, the
				// reader's form of SQL NULL, before any conversion is attempted.
				object oTemp;
				int intTemp;
				ArrayList alTemp;
				// Column 0 holds a compressed, comma-separated list of colour entries. They are
				// added to the existing LineColors collection, which is not cleared first.
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
				{
					// For example, unzipped text "Red,,White" splits into "Red", "" and "White";
					// the empty middle entry is skipped by the length check below.
					string[] strTemp = Zip.UnZipData((byte[])oTemp).Split(",".ToCharArray());
					foreach (string i in strTemp)
					{
						if (i != null && i.Length > 0)
						{
							// Any exception from Add is swallowed, so one rejected colour does not
							// stop loading of the rest of the line item.
							try
							{
								oLI.LineColors.Add(i);
							}
							catch
							{
							}
						}
					}
				}

				// LINotes and most text columns that follow are stored compressed. Zip.UnZipData
				// yields text, while UnZipDataByte, used for the drawing and image, yields raw
				// bytes.
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
				{
					oLI.LINotes = Zip.UnZipData((byte[])oTemp);
				}

				// A null drawing column is the only case that raises the caller's flag; a present
				// value is decompressed to bytes rather than text.
				oTemp = myReader[intField++];
				if (oTemp == System.DBNull.Value)
				{
					bCheckUnitDrawingTable = true;
				}
				else
				{
					// The stream wraps the decompressed bytes and starts at position 0, ready for
					// whatever later reads SerializedDrawingPrimes.
					oLI.SerializedDrawingPrimes = new MemoryStream(Zip.UnZipDataByte((byte[])oTemp));
				}
				oTemp = myReader[intField++];
				// The image is decoded from a memory stream that is not disposed here; GDI+ needs
				// the source stream of a Bitmap to stay open for as long as the Bitmap is used.
				if (oTemp != System.DBNull.Value)
					oLI.SetImage(new Bitmap(new MemoryStream(Zip.UnZipDataByte((byte[])oTemp))));
				oTemp = myReader[intField++];
				// Native byte columns such as this one are stored exactly as read, without
				// decompression, unlike the zipped columns around them.
				if (oTemp != System.DBNull.Value) oLI.SpecialUnitDrawingNative = (byte[])oTemp;
				oTemp = myReader[intField++];
				// Convert.ToBoolean accepts a SQL bit as well as numeric values, and any non-zero
				// number becomes true.
				if (oTemp != System.DBNull.Value) oLI.SpecialUnitDrawingSet = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Description = Zip.UnZipData((byte[])oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ExtraDataNative = (byte[])oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderChangesDocument = Zip.UnZipData((byte[])oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderBOM = Zip.UnZipData((byte[])oTemp);
				oTemp = myReader[intField++];
                // The value is unboxed as int before the enum cast, so the column must come back
                // as a 32-bit integer. A smallint or tinyint would throw InvalidCastException,
                // which ends up in the catch below.
                if (oTemp != System.DBNull.Value)
					oLI.specialOrderStatus = (SpecialOrderStatus)((int)oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderOpened = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderStatusID = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderRouting = Zip.UnZipData((byte[])oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderIntegrationData = Zip.UnZipData((byte[])oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderUnit = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderApproval = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderCanCopy = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialUnitPricingSet = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				// This is one of the few columns with a default: a null here sets
				// MarginPreferencesSet to true instead of leaving the property untouched.
				oLI.MarginPreferencesSet = (oTemp != DBNull.Value) ? Convert.ToBoolean(oTemp) : true;
				oTemp = myReader[intField++];
				// A direct DateTime cast accepts only a date/time column, with no string
				// conversion.
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderDate = (DateTime)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderChangesNotApproved = Zip.UnZipData((byte[])oTemp);
				oTemp = myReader[intField++];
				// Convert.ToDateTime is more lenient than the direct cast above: it accepts a
				// DateTime or a parsable string, and the other date columns read this way behave
				// the same.
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderApprovalDate = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderEmailSent = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderExpireDate = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderAttachementFileName = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderAttachmentData = (byte[])oTemp;
				oTemp = myReader[intField++];
				// Converting through ToString and int.Parse accepts any column type whose text is
				// a plain integer. For example, a tinyint 3 becomes "3" and then 3, unlike the
				// direct int unboxing used elsewhere.
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderWorkStatus = (ZALDETIA.CommonLibrary.Quotation.SpecialOrderWorkStatuses)int.Parse(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderSchedulingType = (ZALDETIA.CommonLibrary.Quotation.SpecialOrderSchedulingTypes)int.Parse(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderQuantityReapproval = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderExtraFieldsXml = Zip.UnZipData((byte[])oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderProcessComplete = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderStatusIDOriginal = int.Parse(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderCustomField1 = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SpecialOrderCustomField2 = oTemp.ToString();
				oTemp = myReader[intField++];
				// Quantities are narrowed to float by Convert.ToSingle, so large or very precise
				// stored values are rounded.
				if (oTemp != System.DBNull.Value) oLI.Quantity = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.LineItemQuantity = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				// A direct unboxing cast to an enum succeeds only when the boxed value has the
				// enum's underlying type, so this column's SQL type must match it exactly.
				if (oTemp != System.DBNull.Value) oLI.productionStatus = (ProductionStatus)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.PackingCharge = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				// Convert.ToInt32 accepts any integral column type here, unlike the direct enum
				// cast just above.
				if (oTemp != System.DBNull.Value) oLI.Canceled = (CanceledStatus)(Convert.ToInt32(oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.QuantityCanHaveDecimal = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SeqID = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Comment = Zip.UnZipData((byte[])oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Room = Zip.UnZipData((byte[])oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ProductCode = oTemp.ToString();
				oTemp = myReader[intField++];
				// Guid columns are unboxed directly, so they must be uniqueidentifier in the
				// result set.
				if (oTemp != System.DBNull.Value) oLI.ShippingMethodID = (System.Guid)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ShippingZoneID = (System.Guid)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Series = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Family = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.UnitType = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ShippingVolume = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
                // ConfigurationStatus is also unboxed straight to the enum, so the column type
                // must equal the enum's underlying type.
                if (oTemp != System.DBNull.Value)
					oLI.ConfigurationStatus = (ZALDETIA.CommonLibrary.ConfigurationStatus)(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Warehouse = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Category1 = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Category2 = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Category3 = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Category4 = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.Category5 = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.IntegrationID = Convert.ToString(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Weight = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.SendToManufacturing = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				// The dealer freight, handling and misc columns are unboxed straight to double, so
				// each must be a SQL float; a decimal or real column would fail the cast.
				if (oTemp != System.DBNull.Value) oLI.DealerFreight = (double)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DealerHandling = (double)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DealerMisc = (double)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
				{
					// The same value seeds both Number and OrigNumber, so right after loading they
					// are equal. For example, a stored 12 gives Number 12 and OrigNumber 12.
					intTemp = ((int)oTemp);
					oLI.Number = intTemp;
					oLI.OrigNumber = intTemp;
				}
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PurchasingLeadTime = ((int)oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.LimitationsNative = (byte[])oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.MarkupPct = (double)oTemp;
				oTemp = myReader[intField++];
				// The double cast over a decimal unbox requires a SQL decimal or money column. The
				// value is then narrowed to double, so very long decimals lose precision.
				if (oTemp != System.DBNull.Value) oLI.MarkupAmt = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.TwoStepMarkupAmt = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.TwoStepMarkupPct = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.FreightCharge = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Tax1 = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Tax2 = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Tax3 = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Tax4 = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ManufacturerFreight = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.FreightPct = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				// The value passes through Convert.ToSingle before widening to double, so
				// LaborBucketAmt carries only single precision, roughly seven significant digits.
				if (oTemp != System.DBNull.Value)
					oLI.LaborBucketAmt = (double)Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.LaborBucketPct = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.LaborTaxable = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.FreightTaxable = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				// The integration data is decompressed and then normalised, so that a payload
				// saved with one extra layer of wrapping or escaping comes out with a single
				// integrationdata element. Every check is a plain string test on the unzipped
				// text.
				if (oTemp != System.DBNull.Value)
				{
					oLI.IntegrationData = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])oTemp);
					// Case: the real payload was stored escaped inside an outer element. Parsing
					// the XML and taking InnerText unescapes it. For example,
					// "<integrationdata>&lt;integrationdata&gt;x&lt;/integrationdata&gt;</integrationdata>"
					// becomes "<integrationdata>x</integrationdata>".
					if (oLI.IntegrationData.StartsWith("<integrationdata>&lt;integrationdata&gt;"))
					{
						XmlDocument xml = new XmlDocument();
						// LoadXml throws XmlException on text that is not well-formed, which ends
						// the whole load through the outer catch.
						xml.LoadXml(oLI.IntegrationData);
						oLI.IntegrationData = xml.DocumentElement.InnerText;
						// Adds the wrapper element only if the unescaped text has no opening
						// integrationdata tag anywhere in it.
						if (oLI.IntegrationData.IndexOf("<integrationdata>") == -1)
						{
							oLI.IntegrationData = "<integrationdata>" + oLI.IntegrationData + "</integrationdata>";
						}
					}
					else if (oLI.IntegrationData.StartsWith("<integrationdata><integrationdata>"))// Cleans up integration data that was nested more than once.
					{
						// This branch handles a payload wrapped twice with real tags, possibly
						// with an escaped copy inside. For example,
						// "<integrationdata><integrationdata><a/></integrationdata></integrationdata>"
						// loses all four tags and becomes "<a/>". It is then rewrapped below as
						// "<integrationdata><a/></integrationdata>".
						string strCleanup = oLI.IntegrationData;
						// Replace removes every occurrence, including any integrationdata tags
						// inside the payload itself, not only the outer pairs; the match is
						// case-sensitive.
						strCleanup = strCleanup.Replace("<integrationdata>", "");
						strCleanup = strCleanup.Replace("</integrationdata>", "");
						oLI.IntegrationData = strCleanup;
						// After stripping, the text may still hold an escaped wrapper. For
						// example, "&lt;integrationdata&gt;&lt;a/&gt;&lt;/integrationdata&gt;" has
						// its escaped tags turned into real ones, giving
						// "<integrationdata>&lt;a/&gt;</integrationdata>". Parsing that and taking
						// InnerText yields "<a/>", which is wrapped once.
						if (oLI.IntegrationData.StartsWith("&lt;integrationdata&gt;"))
						{
							// Each Replace converts every escaped occurrence, not only the first
							// and last, before the text is parsed.
							oLI.IntegrationData = oLI.IntegrationData.Replace("&lt;integrationdata&gt;", "<integrationdata>");
							oLI.IntegrationData = oLI.IntegrationData.Replace("&lt;/integrationdata&gt;", "</integrationdata>");
							XmlDocument xml = new XmlDocument();
							xml.LoadXml(oLI.IntegrationData);
							oLI.IntegrationData = "<integrationdata>" + xml.DocumentElement.InnerText + "</integrationdata>";
						}
						// Covers the plain nested case, where stripping left bare content with no
						// wrapper at all.
						if (oLI.IntegrationData.IndexOf("<integrationdata>") == -1)
						{
							oLI.IntegrationData = "<integrationdata>" + oLI.IntegrationData + "</integrationdata>";
						}
					}
					// An empty result is cleared to an empty string. The lowercase search matches
					// a self-closing integrationdata element after the first character, for
					// example at index 17 in "<integrationdata><integrationdata
					// /></integrationdata>". The case-sensitive equality tests cover the exact
					// forms, including the self-closing element at position 0, which IndexOf > 0
					// does not count.
					if (oLI.IntegrationData.ToLower().IndexOf("<integrationdata />") > 0 || oLI.IntegrationData == "<integrationdata />" || oLI.IntegrationData== "<integrationdata>&lt;integrationdata&gt;")
					{
						oLI.IntegrationData = "";
					}
				}
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ListPrice = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.OriginalDealerPrice = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.OriginalListPrice = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.OriginalManufacturerPrice = Convert.ToDouble(oTemp);
				// Twelve consecutive columns become ExtraFields in column order. A null column is
				// stored as an empty string rather than skipped, so the list always has exactly
				// twelve entries and each index lines up with its column. The capacity of 16 is
				// only the initial allocation.
				alTemp = new ArrayList(16);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				oTemp = myReader[intField++];
				alTemp.Add((oTemp != System.DBNull.Value) ? oTemp.ToString() : string.Empty);
				// ExtraFields is replaced outright with the new list, unlike LineColors, which is
				// appended to.
				oLI.ExtraFields = alTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.CategoryCode = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DealerPrice = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DealerExtendedPrice = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.TwoStepPrice = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.TwoStepExtendedPrice = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.CustomerExtendedPrice = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.CustomerPrice = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ManufacturerExtendedPrice = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ManufacturerPrice = (double)(decimal)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ManufacturerExtendedCost = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ManufacturerCost = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ConfiguratorID = (System.Guid)oTemp;
				oTemp = myReader[intField++];
				// Like the other direct enum casts, this needs the boxed column type to equal
				// ConfiguratorTypes' underlying type.
				if (oTemp != System.DBNull.Value) oLI.ConfiguratorType = (ZALDETIA.CommonLibrary.ConfiguratorTypes)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.LineItemOrder = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.LeadTime = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PurchasingStatus = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ManufacturingStatus = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ExpectedReleaseToManufacturingDate = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ReleasedToManufacturingDate = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.StartByDate = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ExpectedPurchaseDate = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.PurchaseDate = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ShipDate = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DateInvoiced = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DateShipped = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.LastRevisionDate = System.Convert.ToDateTime((oTemp));
				oTemp = myReader[intField++];
				// Convert.ToInt32 before the enum cast lets any integral column type through. The
				// resulting enum value is not checked against the defined members.
				if (oTemp != System.DBNull.Value) oLI.AssemblyType = (ZALDETIA.CommonLibrary.Quotation.AssemblyTypes)Convert.ToInt32(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.IsPKGenerated = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.OverrideDealerPrice = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.OverrideDealerDiscount = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.OverrideCustomerPrice = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.ZeroPrice = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DPPositive = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DPNegative = Convert.ToSingle(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.RushOrder = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DealerMarkupPct = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.DealerMarkupAmt = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.UnitDrawingHashCode = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value) oLI.UnitDrawingHashCheckDigit = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomerListPrice = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomerDiscountableAmount = (double)float.Parse(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Deleted = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.TaskID = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.JambDepth = float.Parse(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.JambDepthText = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomerIsTaxable = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Discountable = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Commissionable = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PreFinished = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.RoughOpeningWidth = float.Parse(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.RoughOpeningHeight = float.Parse(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.MaximumQty = float.Parse(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomLineType = Convert.ToInt32(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PartNumber = Convert.ToInt32(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CreatedByInternalUser = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.DealerQuotePrice = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomerListPriceService = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.DealerQuotePriceLocked = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomerListPriceLocked = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.DealerPriceLocked = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomerPriceLocked = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PriceAdjustmentFactor = float.Parse(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.IsManagedAccessory = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ManagedAccessoryCode = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.NeedsCustomColor = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				// Loads into the CustomColor object oLI already holds instead of assigning a new
				// one, so oLI.CustomColor must be non-null on entry whenever this column has a
				// value.
				if (oTemp != System.DBNull.Value)
					oLI.CustomColor.LoadSerialization(ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomColorType = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PKNotes = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CanHaveServiceCharge = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.LineLevel = Convert.ToInt32(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ProjectName = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PONumber = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CPRNumber = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomerDeliveryDate = (DateTime)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ReasonCode = Convert.ToInt32(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ResponsibilityCode = Convert.ToInt32(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.RefOrderNum = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.RefSpacerNum = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.RefItemNum = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.RefSequenceNum = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ReasonCodeDate = (DateTime)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ServiceCharge = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.LastModified = Convert.ToDateTime(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.GLCode = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.RestockPct = Convert.ToDouble(oTemp.ToString());
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.SourceLineItem = (System.Guid)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.DescriptionXML = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.OSMCount = Convert.ToInt32(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Installable = (Installable)Convert.ToInt32(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.OrderDate = Convert.ToDateTime(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.OverriddenDealerPrice = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ApplyDiscToOverriddenDealerPrice = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Backordered = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.LastRepriceDate = (DateTime)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.InstallationCharge = Convert.ToDouble(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomTextField1 = oTemp.ToString();
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.IsScreen = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.DelayedReleaseStatus = (DelayedReleaseStatus)Convert.ToInt32(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ManufacturerPricingLocked = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.OnceSpecialOrderApproved = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.DealerIsTaxable = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.DealerTaxableLocked = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.CustomerTaxableLocked = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PriceChangeType = (System.Guid)oTemp;
				oTemp = myReader[intField++];
				// ClientSKUID and the following ClientSKUVersion are unboxed as int, so these
				// columns must be 32-bit integers.
				if (oTemp != System.DBNull.Value)
					oLI.ClientSKUID = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ClientSKUVersion = (int)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ManufacturingNotRequired = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.IsDoor = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.HasPKCustomSetupCharge = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.UseLinealFeet = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PKGeneratedLineID = oTemp.ToString();
				oTemp = myReader[intField++];
				// This is the second column with a default: a null UserContext becomes
				// UserContexts.Staging rather than keeping the prior value.
				oLI.UserContext = (oTemp != System.DBNull.Value) ? (UserContexts)Convert.ToInt32(oTemp) : UserContexts.Staging;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.LockType = (LineItemLockType)(Convert.ToInt32(oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ProductCodeLocked = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.HiddenLine = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ProductTypeID = Convert.ToInt32(oTemp);

				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.IndependentCustomerPrice = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ManufacturingBranchID = (Guid)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.ShippingBranchID = (Guid)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Tax1ClientsTaxCodeID = Convert.ToInt32((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Tax2ClientsTaxCodeID = Convert.ToInt32((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Tax3ClientsTaxCodeID = Convert.ToInt32((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.Tax4ClientsTaxCodeID = Convert.ToInt32((oTemp));
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PrintSuppressFlag = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
				// ContractAdjustedQuantity is unboxed directly to double, so the column must be a
				// SQL float.
				if (oTemp != System.DBNull.Value)
					oLI.ContractAdjustedQuantity = (double)oTemp;
				oTemp = myReader[intField++];
				if (oTemp != System.DBNull.Value)
					oLI.PKPreFinished = Convert.ToBoolean(oTemp);
				oTemp = myReader[intField++];
                // Unlike Canceled, this status goes through Convert.ToByte, so the stored value
                // must lie between 0 and 255. Otherwise an OverflowException is raised and wrapped
                // below.
                if (oTemp != System.DBNull.Value)
					oLI.VendorIndependentCanceled = (CanceledStatus)(Convert.ToByte(oTemp));

                //PackageName
                oTemp = myReader[intField++];
                // Direct string casts need a character column; other types throw
                // InvalidCastException rather than being converted.
                if (oTemp != System.DBNull.Value)
                    oLI.PackageName = (string)oTemp;

                //PackageNumber
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.PackageNumber = (string)oTemp;

                //SentToBackendSystem
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.SentToBackendSystem = Convert.ToBoolean(oTemp);

                //BOMXML
                oTemp = myReader[intField++];
                // BOMXML is compressed text like the other zipped columns and is stored on the
                // line item already expanded.
                if (oTemp != System.DBNull.Value) oLI.BOMXML = Zip.UnZipData((byte[])oTemp);

                //PricingComplete
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.PricingComplete = Convert.ToBoolean(oTemp);

                //BackorderSource
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.BackorderSource = (Guid)oTemp;

                //OriginalCustomerPrice
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.OriginalCustomerPrice = Convert.ToDouble(oTemp);

                //FrameHeight
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.FrameHeight = Convert.ToSingle(oTemp);

                //FrameWidth
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.FrameWidth = Convert.ToSingle(oTemp);

                //ExtendedInstallWarranty
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.ExtendedInstallWarranty = Convert.ToBoolean(oTemp);

                //PKExtendedInstallWarranty
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.PKExtendedInstallWarranty = Convert.ToBoolean(oTemp);

                // Writes through the TouchQuote object held by oLI, so that object must already
                // exist whenever this column is not null.
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.TouchQuote.CustomLineName = Convert.ToString(oTemp);

                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.IsRemake = Convert.ToBoolean(oTemp);

                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.OriginalOrderNumber = Convert.ToString(oTemp);

                //SpecialOrderGlass
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.SpecialOrderGlass = Convert.ToBoolean(oTemp);

                //SpecialOrderWoodType
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.SpecialOrderWoodType = Convert.ToBoolean(oTemp);

                //SpecialOrderSize
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.SpecialOrderSize = Convert.ToBoolean(oTemp);

                //SpecialOrderGrilles
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.SpecialOrderGrilles = Convert.ToBoolean(oTemp);

                //SpecialOrderAccessory
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.SpecialOrderAccessory = Convert.ToBoolean(oTemp);

                //SpecialOrderOther
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.SpecialOrderOther = Convert.ToBoolean(oTemp);  
				
				//SpecialOrderLeadTime
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
					oLI.SpecialOrderLeadTime = Convert.ToInt32(oTemp);

                // CustomerPricingOption is cast from any integral column type through
                // Convert.ToInt32.
                oTemp = myReader[intField++];
                if (oTemp != System.DBNull.Value)
                    oLI.CustomerPricingOption = (CustomerPricingOptions) Convert.ToInt32(oTemp);
                
                //SpecialOrderChangesInternalNotes
                oTemp = myReader[intField++];
                // This is the last column read. A new column is best read after this one and added
                // at the same position in the query, so every earlier ordinal stays intact.
                if (oTemp != System.DBNull.Value) oLI.SpecialOrderChangesInternalNotes = Zip.UnZipData((byte[])oTemp);
            }
			catch (Exception ex)
			{
				// The original exception stays available as InnerException. Examples are an
				// InvalidCastException from a mismatched column type, or an
				// IndexOutOfRangeException when the row has fewer columns than are read here.
				throw new Exception("There was an unexpected error loading a line item. Verify that RemoteDataAccess.dll and the line item loading stored procedure are up to date.", ex);
			}
		}
	}
}
