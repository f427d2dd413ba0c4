/*
 * Holds a quote's customer-side and dealer-side pricing totals and writes them as report XML. It
 * also sums one line-item master's line prices into extended and unit totals, round-trips printer
 * and page settings through small XML strings, and models an image overlay that is valid only
 * inside a date window. The XML writers create an XmlWriter over a StringBuilder, emit fixed
 * element names, and flush and close the writer before returning the text. The readers load that
 * text with XmlDocument and look up the same element names, so both sides of each pair must keep
 * their names and nesting in step.
 */
using Ionic.Zip;
using System;
using System.Data.SqlClient;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Linq;
using StringBuilder = System.Text.StringBuilder;
using System.Linq.Expressions;
using ZALDETIA.CommonLibrary.Quotation;
using System.Security.Policy;

namespace ZALDETIA.CommonLibrary
{
/// <summary>
/// Plain container of quote totals filled in by pricing code elsewhere; the money amounts are
/// mostly double, while the surtax and payment values are decimal.
/// </summary>
[Serializable()]
public class QuotePricingTotals
{
	public QuotePricingTotals()
	{
		// Creates the nested discount totals up front so the property is never null right after
		// construction.
		QuoteDiscountTotals = new QuoteDiscountTotals();
	}

	// Any lines getting priced that are Spec Orders that don't have a set price or cost
	public bool AnyLinesDisplayTBD { get; set; }

	public bool CustomerHasDiscount { get; set; }
	public bool CustomerInsuranceUpdated { get; set; }

	/// <summary>
	/// Customer-facing charge totals; each is written to report XML as culture currency text.
	/// </summary>
	public double CustomerTotalSalesTax { get; set; }
	public double CustomerTotalFreightCharge { get; set; }
	public double CustomerTotalLaborCharge { get; set; }
	public double CustomerTotalInstallCharge { get; set; }
	public double CustomerTotalMarkup { get; set; }
	public double CustomerTotalDiscount { get; set; }
	public double CustomerTotalChargesCost { get; set; }

	public double CustomerInsuranceTotal { get; set; }
	public double CustomerSubTotal { get; set; }
	public double CustomerGrandTotalWithoutDiscount { get; set; }
	public double CustomerSubTotalExtended { get; set; }
	public double CustomerGrandTotal { get; set; }

	/// <summary>
	/// Dealer-side totals keep two separate sales tax amounts, and both are exported.
	/// </summary>
	public double DealerTotalSalesTax1 { get; set; }
	public double DealerTotalSalesTax2 { get; set; }
	public double DealerTotalFreightCharge { get; set; }
	public double DealerTotalHandlingCharge { get; set; }
	public double DealerTotalMiscCharge { get; set; }
	public double DealerTotalPackingCharge { get; set; }
	public double DealerTotalInstallCharge { get; set; }
	public double DealerTotalChargesCost { get; set; }
	public double DealerSubTotal { get; set; }
	public double DealerGrandTotalWithoutDiscount { get; set; }
	public double DealerGrandTotal { get; set; }

	public double TotalListPrice { get; set; }
	public double TotalCustomerListPrice { get; set; }
	public double TotalManufacturerPrice { get; set; }

	/// <summary>
	/// Of these decimals, SurTaxRate is exported as a plain number, while TotalSurtax, SurTaxLimit
	/// and TotalPayments are exported as currency.
	/// </summary>
	public decimal TotalSurtax { get; set; }
	public decimal SurTaxRate { get; set; }
	public decimal SurTaxLimit { get; set; }

	public decimal TotalPayments { get; set; }

	public QuoteDiscountTotals QuoteDiscountTotals { get; set; }

	public double TotalProfit { get; set; }

	public double CustomerUnitTotal { get; set; }
	public double DealerUnitTotal { get; set; }

	public double CustomerNonConfigPartsTotal { get; set; }
	public double DealerNonConfigPartsTotal { get; set; }

	public double CustomerTax1 { get; set; }
	public double CustomerTax2 { get; set; }

	public double TotalRetention { get; set; }
	public double TotalSaving { get; set; }

	/// <summary>
	/// Returns the report XML as a string by letting GetSerializationForReports write into a writer
	/// that targets a StringBuilder.
	/// </summary>
	public string GetXmlForReports()
	{
		StringBuilder oStringBuilder = new StringBuilder();
		XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
		GetSerializationForReports(oXmlWriter);

		// The writer buffers output, so it must be flushed and closed before the builder's text is
		// read; otherwise the string can come back cut short.
		oXmlWriter.Flush();
		oXmlWriter.Close();

		return oStringBuilder.ToString();
	}

	/// <summary>
	/// Writes a single PricingTotals element whose children appear in alphabetical order of name.
	/// Money values use the "c" format, so the text follows the current culture's currency symbol
	/// and rounding, and booleans come out as "True" or "False". CustomerGrandTotalWithoutDiscount,
	/// DealerGrandTotalWithoutDiscount, TotalSaving and QuoteDiscountTotals are not written. The
	/// caller owns the writer: this method neither flushes nor closes it.
	/// </summary>
	public void GetSerializationForReports(XmlWriter myXmlTextWriter)
	{
		myXmlTextWriter.WriteStartElement("PricingTotals");
		// Written with bool.ToString, so a report sees "True" whenever any priced line should show
		// TBD instead of a price.
		myXmlTextWriter.WriteStartElement("AnyLinesDisplayTBD");
		myXmlTextWriter.WriteString(AnyLinesDisplayTBD.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerGrandTotal");
		myXmlTextWriter.WriteString(CustomerGrandTotal.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerHasDiscount");
		myXmlTextWriter.WriteString(CustomerHasDiscount.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerInsuranceTotal");
		myXmlTextWriter.WriteString(CustomerInsuranceTotal.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerInsuranceUpdated");
		myXmlTextWriter.WriteString(CustomerInsuranceUpdated.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerNonConfigPartsTotal");
		myXmlTextWriter.WriteString(CustomerNonConfigPartsTotal.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerSubTotal");
		myXmlTextWriter.WriteString(CustomerSubTotal.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerSubTotalExtended");
		myXmlTextWriter.WriteString(CustomerSubTotalExtended.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerTax1");
		myXmlTextWriter.WriteString(CustomerTax1.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerTax2");
		myXmlTextWriter.WriteString(CustomerTax2.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerTotalChargesCost");
		myXmlTextWriter.WriteString(CustomerTotalChargesCost.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerTotalDiscount");
		myXmlTextWriter.WriteString(CustomerTotalDiscount.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerTotalFreightCharge");
		myXmlTextWriter.WriteString(CustomerTotalFreightCharge.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerTotalInstallCharge");
		myXmlTextWriter.WriteString(CustomerTotalInstallCharge.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerTotalLaborCharge");
		myXmlTextWriter.WriteString(CustomerTotalLaborCharge.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerTotalMarkup");
		myXmlTextWriter.WriteString(CustomerTotalMarkup.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerTotalSalesTax");
		myXmlTextWriter.WriteString(CustomerTotalSalesTax.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("CustomerUnitTotal");
		myXmlTextWriter.WriteString(CustomerUnitTotal.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("DealerGrandTotal");
		myXmlTextWriter.WriteString(DealerGrandTotal.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("DealerNonConfigPartsTotal");
		myXmlTextWriter.WriteString(DealerNonConfigPartsTotal.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("DealerSubTotal");
		myXmlTextWriter.WriteString(DealerSubTotal.ToString("c"));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("DealerTotalChargesCost");
		myXmlTextWriter.WriteString(DealerTotalChargesCost.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("DealerTotalFreightCharge");
		myXmlTextWriter.WriteString(DealerTotalFreightCharge.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("DealerTotalHandlingCharge");
		myXmlTextWriter.WriteString(DealerTotalHandlingCharge.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("DealerTotalInstallCharge");
		myXmlTextWriter.WriteString(DealerTotalInstallCharge.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("DealerTotalMiscCharge");
		myXmlTextWriter.WriteString(DealerTotalMiscCharge.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("DealerTotalPackingCharge");
		myXmlTextWriter.WriteString(DealerTotalPackingCharge.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("DealerTotalSalesTax1");
		myXmlTextWriter.WriteString(DealerTotalSalesTax1.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("DealerTotalSalesTax2");
		myXmlTextWriter.WriteString(DealerTotalSalesTax2.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("DealerUnitTotal");
		myXmlTextWriter.WriteString(DealerUnitTotal.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		// Because this decimal value also uses the "c" format, its output text carries the
		// culture's currency symbol and its decimal places.
		myXmlTextWriter.WriteStartElement("SurTaxLimit");
		myXmlTextWriter.WriteString(SurTaxLimit.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("SurTaxRate");
		// No currency format here, so a rate of 0.05 is written as "0.05", using the current
		// culture's decimal separator.
		myXmlTextWriter.WriteString(SurTaxRate.ToString());
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("TotalCustomerListPrice");
		myXmlTextWriter.WriteString(TotalCustomerListPrice.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("TotalListPrice");
		myXmlTextWriter.WriteString(TotalListPrice.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("TotalManufacturerPrice");
		myXmlTextWriter.WriteString(TotalManufacturerPrice.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("TotalPayments");
		myXmlTextWriter.WriteString(TotalPayments.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("TotalProfit");
		myXmlTextWriter.WriteString(TotalProfit.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("TotalRetention");
		myXmlTextWriter.WriteString(TotalRetention.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		myXmlTextWriter.WriteStartElement("TotalSurtax");
		myXmlTextWriter.WriteString(TotalSurtax.ToString("c"));
		myXmlTextWriter.WriteEndElement();

		// Closes PricingTotals; each start element above is paired with its own end, so this
		// closes the root.
		myXmlTextWriter.WriteEndElement();
	}

	/// <summary>
	/// Sums every line in the master's LineItems into eight price totals and a TBD flag, all
	/// returned through out parameters. A null master throws when LineItems is read, and an empty
	/// list returns all zeros and false.
	/// </summary>
	public static void CalculateTotalPricesForLIM(Quotation.clsLineItemMaster lineItemMaster, out double totalExtendedListPrice,
		out double totalExtendedCustomerPrice, out double totalExtendedTwoStepPrice, out double totalExtendedDealerPrice,
		out double totalDealerPrice, out double totalCustomerListPrice, out double totalCustomerPrice,
		out double totalTwoStepPrice, out bool hasAnyTBDLines, SpecialOrderBeforePricingSetDisplayTBD specialOrderBeforePricingSetDisplayTBD)
	{
		// Every out parameter is zeroed first because the loop adds to them with += and C#
		// requires them assigned before return.
		totalExtendedListPrice = 0.0;
		totalExtendedCustomerPrice = 0.0;
		totalExtendedTwoStepPrice = 0.0;
		totalExtendedDealerPrice = 0.0;
		totalDealerPrice = 0.0;
		totalCustomerListPrice = 0.0;
		totalCustomerPrice = 0.0;
		totalTwoStepPrice = 0.0;
		hasAnyTBDLines = false;

		foreach (Quotation.clsLineItem quoteLine in lineItemMaster.LineItems)
		{
			// Each line's price times quantity is rounded to two places before it is added, so the
			// totals match per-line amounts. For example, a list price of 3.333 with quantity 3
			// gives 9.999, and 10.00 is added.
			totalExtendedListPrice += Math.Round((quoteLine.ListPrice * quoteLine.Quantity), 2);
			totalExtendedCustomerPrice += Math.Round(quoteLine.CustomerPrice * quoteLine.Quantity, 2);
			totalExtendedTwoStepPrice += Math.Round(quoteLine.TwoStepPrice * quoteLine.Quantity, 2);
			totalExtendedDealerPrice += Math.Round(quoteLine.DealerPrice * quoteLine.Quantity, 2);

			// These four totals add the per-unit price once per line, ignoring quantity. Dealer
			// prices of 5 and 7 with quantities 2 and 3 give 12 here but 31 in the extended total.
			// Customer list price has only this unit total and no extended total.
			totalDealerPrice += quoteLine.DealerPrice;
			totalCustomerListPrice += quoteLine.CustomerListPrice;
			totalCustomerPrice += quoteLine.CustomerPrice;
			totalTwoStepPrice += quoteLine.TwoStepPrice;

			// A line counts as TBD only when the display setting is not None, the line is a
			// special-order unit, and its special pricing is not set. After the flag turns true,
			// the first test skips the rest.
			if (!hasAnyTBDLines
			  && specialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.None
			  && quoteLine.SpecialOrderUnit && !quoteLine.SpecialUnitPricingSet)
			{
				hasAnyTBDLines = true;
			}
		}
	}
}

/// <summary>
/// Static helpers that turn printer and page settings into XML strings and back; each Deserialize
/// method expects exactly the element layout that the matching Serialize method writes.
/// </summary>
public class Printers
{

	/// <summary>
	/// Writes PrinterSettings as XML
	/// </summary>
	/// <param name="oPrinterSettings"></param>
	/// <returns></returns>
	public static String SerializeReportPrinterSettings(System.Drawing.Printing.PrinterSettings oPrinterSettings)
	{
		// Same writer pattern as the report totals: build into a StringBuilder, then flush and
		// close before returning its text.
		StringBuilder oStringBuilder = new StringBuilder();

		XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

		oXmlWriter.WriteStartElement("PrinterSettings");
		oXmlWriter.WriteStartElement("Copies");
		oXmlWriter.WriteString(oPrinterSettings.Copies.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("Collate");
		oXmlWriter.WriteString(oPrinterSettings.Collate.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("Duplex");
		// Enum values are stored as their integer value, and the reader casts the integer straight
		// back to Duplex.
		oXmlWriter.WriteString(((int)oPrinterSettings.Duplex).ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("FromPage");
		oXmlWriter.WriteString(oPrinterSettings.FromPage.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("MaximumPage");
		oXmlWriter.WriteString(oPrinterSettings.MaximumPage.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("MinimumPage");
		oXmlWriter.WriteString(oPrinterSettings.MinimumPage.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("PrinterName");
		// When there is no printer name, the element is still written but left empty, and the
		// reader then keeps the default printer from new PrinterSettings.
		if (oPrinterSettings.PrinterName != null && oPrinterSettings.PrinterName.Length > 0)
		{
			oXmlWriter.WriteString(oPrinterSettings.PrinterName.ToString());
		}
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("PrintFileName");
		// Any exception while reading or writing the file name is swallowed and the element stays
		// empty; the end element below is still written, so the XML stays well formed.
		try
		{
			if (oPrinterSettings.PrintFileName != null && oPrinterSettings.PrintFileName.Length > 0)
			{
				oXmlWriter.WriteString(oPrinterSettings.PrintFileName.ToString());
			}
		}
		catch
		{
		}
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("PrintRange");
		// Stored as the integer value of PrintRange for the same cast-back as Duplex.
		oXmlWriter.WriteString(((int)oPrinterSettings.PrintRange).ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("PrintToFile");
		oXmlWriter.WriteString(oPrinterSettings.PrintToFile.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("ToPage");
		oXmlWriter.WriteString(oPrinterSettings.ToPage.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteEndElement();

		oXmlWriter.Flush();
		oXmlWriter.Close();

		return oStringBuilder.ToString();
	}

	/// <summary>
	/// Converts XML back into PrinterSettings
	/// </summary>
	/// <param name="sPrinterSettings"></param>
	/// <returns></returns>
	public static System.Drawing.Printing.PrinterSettings DeserializeReportPrinterSettings(String sPrinterSettings)
	{
		// Starts from a default PrinterSettings; only the values found in the XML are overwritten.
		System.Drawing.Printing.PrinterSettings oPrinterSettings = new System.Drawing.Printing.PrinterSettings();

		XmlDocument oXmlDocument = new XmlDocument();
		// LoadXml throws on malformed text. A missing child element makes the indexer below return
		// null, so reading its InnerText throws.
		oXmlDocument.LoadXml(sPrinterSettings);

		XmlNode oXmlNode = oXmlDocument.DocumentElement;

		// Copies is an Int16 property, so a stored value above 32767 makes Convert.ToInt16 throw
		// an OverflowException.
		oPrinterSettings.Copies = (Int16)System.Convert.ToInt16(oXmlNode["Copies"].InnerText);
		// Convert.ToBoolean accepts the "True" and "False" text written by bool.ToString, in any
		// letter case.
		oPrinterSettings.Collate = (Boolean)System.Convert.ToBoolean(oXmlNode["Collate"].InnerText);
		oPrinterSettings.Duplex = (System.Drawing.Printing.Duplex)System.Convert.ToInt32(oXmlNode["Duplex"].InnerText);
		oPrinterSettings.FromPage = (Int32)System.Convert.ToInt32(oXmlNode["FromPage"].InnerText);
		oPrinterSettings.MaximumPage = (Int32)System.Convert.ToInt32(oXmlNode["MaximumPage"].InnerText);
		oPrinterSettings.MinimumPage = (Int32)System.Convert.ToInt32(oXmlNode["MinimumPage"].InnerText);
		// An empty element has InnerText "", so a blank name or file name leaves the default value
		// in place.
		if (oXmlNode["PrinterName"].InnerText != null && oXmlNode["PrinterName"].InnerText.Length > 0)
		{
			oPrinterSettings.PrinterName = (String)(oXmlNode["PrinterName"].InnerText);
		}
		if (oXmlNode["PrintFileName"].InnerText != null && oXmlNode["PrintFileName"].InnerText.Length > 0)
		{
			oPrinterSettings.PrintFileName = (String)(oXmlNode["PrintFileName"].InnerText);
		}
		oPrinterSettings.PrintRange = (System.Drawing.Printing.PrintRange)System.Convert.ToInt32(oXmlNode["PrintRange"].InnerText);
		oPrinterSettings.PrintToFile = (Boolean)System.Convert.ToBoolean(oXmlNode["PrintToFile"].InnerText);
		oPrinterSettings.ToPage = (Int32)System.Convert.ToInt32(oXmlNode["ToPage"].InnerText);

		return oPrinterSettings;
	}


	/// <summary>
	/// Serializes PageSettings
	/// </summary>
	/// <param name="oPageSettings"></param>
	/// <returns></returns>
	public static String SerializeReportPageSettings(System.Drawing.Printing.PageSettings oPageSettings)
	{
		// Writes colour, orientation, and then four nested groups: PaperSize, PaperSource,
		// PrinterResolution and Margins.
		StringBuilder oStringBuilder = new StringBuilder();

		XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

		oXmlWriter.WriteStartElement("PageSettings");

		oXmlWriter.WriteStartElement("Color");
		oXmlWriter.WriteString(oPageSettings.Color.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("Landscape");
		oXmlWriter.WriteString(oPageSettings.Landscape.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("PaperSize");
		oXmlWriter.WriteStartElement("Height");
		// Paper height and width are written as the integers from System.Drawing, in hundredths of
		// an inch.
		oXmlWriter.WriteString(oPageSettings.PaperSize.Height.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("PaperName");
		oXmlWriter.WriteString(oPageSettings.PaperSize.PaperName.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("RawKind");
		oXmlWriter.WriteString(oPageSettings.PaperSize.RawKind.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("Width");
		oXmlWriter.WriteString(oPageSettings.PaperSize.Width.ToString());
		oXmlWriter.WriteEndElement();
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("PaperSource");
		oXmlWriter.WriteStartElement("RawKind");
		oXmlWriter.WriteString(oPageSettings.PaperSource.RawKind.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("SourceName");
		oXmlWriter.WriteString(oPageSettings.PaperSource.SourceName.ToString());
		oXmlWriter.WriteEndElement();
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("PrinterResolution");
		oXmlWriter.WriteStartElement("Kind");
		// The resolution kind is stored as its integer value, and X and Y are written beside it.
		oXmlWriter.WriteString(((int)oPageSettings.PrinterResolution.Kind).ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("X");
		oXmlWriter.WriteString(oPageSettings.PrinterResolution.X.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("Y");
		oXmlWriter.WriteString(oPageSettings.PrinterResolution.Y.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("Margins");
		// Margin values are System.Drawing integers in hundredths of an inch.
		oXmlWriter.WriteStartElement("Bottom");
		oXmlWriter.WriteString(oPageSettings.Margins.Bottom.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("Left");
		oXmlWriter.WriteString(oPageSettings.Margins.Left.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("Right");
		oXmlWriter.WriteString(oPageSettings.Margins.Right.ToString());
		oXmlWriter.WriteEndElement();

		oXmlWriter.WriteStartElement("Top");
		oXmlWriter.WriteString(oPageSettings.Margins.Top.ToString());
		oXmlWriter.WriteEndElement();
		// The first end element closes Margins, and the second closes the PageSettings root.
		oXmlWriter.WriteEndElement();
		oXmlWriter.WriteEndElement();

		oXmlWriter.Flush();
		oXmlWriter.Close();

		return oStringBuilder.ToString();
	}

	/// <summary>
	/// Converts XML back into PageSettings
	/// </summary>
	/// <param name="sPageSettings"></param>
	/// <returns></returns>
	public static System.Drawing.Printing.PageSettings DeserializeReportPageSettings(String sPageSettings)
	{
		// Builds fresh PaperSize, PaperSource, PrinterResolution and Margins objects from the XML
		// and assigns each one to a new PageSettings.
		System.Drawing.Printing.PageSettings oPageSettings = new System.Drawing.Printing.PageSettings();

		XmlDocument oXmlDocument = new XmlDocument();
		oXmlDocument.LoadXml(sPageSettings);

		XmlNode oXmlNode = oXmlDocument.DocumentElement;

		oPageSettings.Color = (Boolean)System.Convert.ToBoolean(oXmlNode["Color"].InnerText);
		oPageSettings.Landscape = (Boolean)System.Convert.ToBoolean(oXmlNode["Landscape"].InnerText);

		System.Drawing.Printing.PaperSize oPaperSize = new System.Drawing.Printing.PaperSize();
		// RawKind 0 is PaperKind.Custom, so only a custom size gets its height, name and width
		// back from the XML; a standard kind keeps only its RawKind.
		oPaperSize.RawKind = (int)System.Convert.ToInt32(oXmlNode["PaperSize"]["RawKind"].InnerText);
		if (oPaperSize.RawKind == 0)
		{
			oPaperSize.Height = (int)System.Convert.ToInt32(oXmlNode["PaperSize"]["Height"].InnerText);
			oPaperSize.PaperName = (String)oXmlNode["PaperSize"]["PaperName"].InnerText;
			oPaperSize.Width = (int)System.Convert.ToInt32(oXmlNode["PaperSize"]["Width"].InnerText);
		}

		oPageSettings.PaperSize = oPaperSize;

		System.Drawing.Printing.PaperSource oPaperSource = new System.Drawing.Printing.PaperSource();
		oPaperSource.RawKind = (int)System.Convert.ToInt32(oXmlNode["PaperSource"]["RawKind"].InnerText);
		// Unlike paper size, the source name is restored for every kind.
		oPaperSource.SourceName = (String)oXmlNode["PaperSource"]["SourceName"].InnerText;

		oPageSettings.PaperSource = oPaperSource;

		System.Drawing.Printing.PrinterResolution oPrinterResolution = new System.Drawing.Printing.PrinterResolution();
		// The integer Kind is cast back to PrinterResolutionKind, and X and Y are copied as
		// stored.
		oPrinterResolution.Kind = (System.Drawing.Printing.PrinterResolutionKind)System.Convert.ToInt32(oXmlNode["PrinterResolution"]["Kind"].InnerText);
		oPrinterResolution.X = (int)System.Convert.ToInt32(oXmlNode["PrinterResolution"]["X"].InnerText);
		oPrinterResolution.Y = (int)System.Convert.ToInt32(oXmlNode["PrinterResolution"]["Y"].InnerText);

		oPageSettings.PrinterResolution = oPrinterResolution;

		System.Drawing.Printing.Margins oMargins = new System.Drawing.Printing.Margins();
		oMargins.Bottom = (int)System.Convert.ToInt32(oXmlNode["Margins"]["Bottom"].InnerText);
		oMargins.Left = (int)System.Convert.ToInt32(oXmlNode["Margins"]["Left"].InnerText);
		oMargins.Right = (int)System.Convert.ToInt32(oXmlNode["Margins"]["Right"].InnerText);
		oMargins.Top = (int)System.Convert.ToInt32(oXmlNode["Margins"]["Top"].InnerText);

		oPageSettings.Margins = oMargins;

		return oPageSettings;
	}
}

/// <summary>
/// An image file name paired with a start and end date. DateTime.MinValue as the end date means
/// there is no end limit.
/// </summary>
public class ImageOverlay : IImageOverlay
{
	public DateTime StartDateTime { get; private set; }
	public DateTime EndDateTime { get; private set; }
	public string ImageFileName
	{
		get { return m_sImageFileName; }
		private set { m_sImageFileName = value; }
	}
	private string m_sImageFileName = String.Empty;

	/// <summary>
	/// Rejects a null or empty file name. When an end date is given, it also rejects a start later
	/// than the end; equal dates are allowed.
	/// </summary>
	public ImageOverlay(string imageFileName, DateTime startDateTime, DateTime endDateTime)
	{
		if (string.IsNullOrEmpty(imageFileName))
		{
			throw new ArgumentNullException("imageFileName");
		}
		// With a MinValue end date, the start-before-end check is skipped, so any start date is
		// accepted.
		if (endDateTime != DateTime.MinValue) //DateTime.MinValue means it's discontinued (valid)
		{
			if (startDateTime > endDateTime)
			{
				throw new ArgumentOutOfRangeException("Enddate cannot be less than Startdate.");
			}
		}
		ImageFileName = imageFileName;
		StartDateTime = startDateTime;
		EndDateTime = endDateTime;
	}

	//If End date is DateTime.MinValue then the status will always be valid otherwise check between Start date and end date
	public bool IsValid()
	{
		// The start date is still checked when there is no end date. Today is local midnight, so a
		// start that carries a time later than midnight stays invalid for the whole of that day.
		if (StartDateTime > DateTime.Today)
			return false;
		if (EndDateTime != DateTime.MinValue) //DateTime.MinValue means it's discontinued (valid)
		{
			// An end date equal to today at midnight is not earlier than Today, so the overlay
			// stays valid through its final day. An end at any time yesterday makes it invalid.
			if (EndDateTime < DateTime.Today)
				return false;
		}
		return true;
	}
}

}
