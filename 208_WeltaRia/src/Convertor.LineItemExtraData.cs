/*
 * Serializes a window group, a mull window group or a bare MIREVELCommon into an "extradata" XML
 * string for a line item, and folds name/value modifiers into price and cost totals. The three
 * GenerateLineItemExtraData overloads share one layout: group-level values, extrafields gated by
 * the parent-line setting, customfields, then a windowsets list and a flat windows list. The two
 * window-group overloads skip most empty or non-positive group values. The MIREVELCommon overload
 * writes every group element and leaves both lists empty. Each overload builds its text through an
 * XmlWriter over a StringBuilder and reads the m_bUseFENMEROSchema field or oAppConfig, while
 * CalculatePrice only changes its ref arguments.
 */
using System;
using System.Text;


using ZALDETIA.CommonLibrary.StockUnit;
using ZALDETIA.CommonLibrary.IStockUnitDataAccess;
using ZALDETIA.CommonLibrary.IStockUnitDataAccess.Factory;
using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRia
{
	/// <summary>
	/// Encapsulates logic to convert window groups into line item data.
	/// </summary>
	public partial class Convertor : IDisposable
	{
		#region Methods
		/// <summary>
		/// Builds the extradata document for one window group and returns it as a string.
		/// bIsParentLine only decides whether extrafields is written. The element order matches the
		/// other two overloads, so a field added here usually needs adding there too to keep the
		/// outputs alike.
		/// </summary>
		private String GenerateLineItemExtraData(AWindowGroup oWMG, bool bIsParentLine)
		{
			// The writer appends into this builder, so the text is complete only after the Flush
			// and Close at the end of the method.
			System.Text.StringBuilder strBuilder = new System.Text.StringBuilder();
			System.Xml.XmlWriter oOutwardWriter = System.Xml.XmlWriter.Create(strBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
			oOutwardWriter.WriteStartElement("extradata");
			// Invariant culture keeps the decimal separator a dot for the double values below. For
			// example, 36.5 is written as "36.5" even where the local culture would give "36,5".
			System.IFormatProvider oFormat = System.Globalization.CultureInfo.InvariantCulture;
			// Zero and negative heights are left out entirely rather than written as 0, so a
			// reader must treat a missing roheight as unset.
			if (oWMG.ROHeight > 0)
			{
				oOutwardWriter.WriteStartElement("roheight", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.ROHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.ROWidth > 0)
			{
				oOutwardWriter.WriteStartElement("rowidth", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.ROWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
			}
			// Only this check trims, so a value of "   " is skipped. A non-blank value is still
			// written untrimmed, and as element text rather than a Value attribute.
			if (oWMG.OverallRO != null && oWMG.OverallRO.Trim().Length > 0)
			{
				oOutwardWriter.WriteStartElement("overallro", null);
				oOutwardWriter.WriteString(oWMG.OverallRO);
				oOutwardWriter.WriteEndElement();
			}
			// From here to airinfiltration2 each string goes into a Value attribute and is skipped
			// only when null or empty. Whitespace-only strings are still written.
			if (oWMG.OverAllUnitSize != null && oWMG.OverAllUnitSize.Length > 0)
			{
				oOutwardWriter.WriteStartElement("overallunitsize", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.OverAllUnitSize);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.UValue != null && oWMG.UValue.Length > 0)
			{
				oOutwardWriter.WriteStartElement("uvalue", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.UValue);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.UValue2 != null && oWMG.UValue2.Length > 0)
			{
				oOutwardWriter.WriteStartElement("uvalue2", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.UValue2);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.DPRating != null && oWMG.DPRating.Length > 0)
			{
				oOutwardWriter.WriteStartElement("dprating", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.DPRating);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.SolarHeatGain != null && oWMG.SolarHeatGain.Length > 0)
			{
				oOutwardWriter.WriteStartElement("solarheatgain", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.SolarHeatGain);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.SolarHeatGain2 != null && oWMG.SolarHeatGain2.Length > 0)
			{
				oOutwardWriter.WriteStartElement("solarheatgain2", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.SolarHeatGain2);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.VisibleLightTransmittance != null && oWMG.VisibleLightTransmittance.Length > 0)
			{
				oOutwardWriter.WriteStartElement("visiblelighttransmittance", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.VisibleLightTransmittance);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.VisibleLightTransmittance2 != null && oWMG.VisibleLightTransmittance2.Length > 0)
			{
				oOutwardWriter.WriteStartElement("visiblelighttransmittance2", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.VisibleLightTransmittance2);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.AirInfiltration1 != null && oWMG.AirInfiltration1.Length > 0)
			{
				oOutwardWriter.WriteStartElement("airinfiltration1", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.AirInfiltration1);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.AirInfiltration2 != null && oWMG.AirInfiltration2.Length > 0)
			{
				oOutwardWriter.WriteStartElement("airinfiltration2", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.AirInfiltration2);
				oOutwardWriter.WriteEndElement();
			}
			// The description texts and warehouse location go into CDATA, so their characters are
			// kept as written rather than escaped as element text.
			if (oWMG.LongConfigDescription != null && oWMG.LongConfigDescription.Length > 0)
			{
				oOutwardWriter.WriteStartElement("longconfigdesc", null);
				oOutwardWriter.WriteCData(oWMG.LongConfigDescription);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.ShortConfigDescription != null && oWMG.ShortConfigDescription.Length > 0)
			{
				oOutwardWriter.WriteStartElement("shortconfigdesc", null);
				oOutwardWriter.WriteCData(oWMG.ShortConfigDescription);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.LongDescription != null && oWMG.LongDescription.Length > 0)
			{
				oOutwardWriter.WriteStartElement("longdescription", null);
				oOutwardWriter.WriteCData(oWMG.LongDescription);   
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.WarehouseLocation != null && oWMG.WarehouseLocation.Length > 0)
			{
				oOutwardWriter.WriteStartElement("warehouselocation", null);
				oOutwardWriter.WriteCData(oWMG.WarehouseLocation);
				oOutwardWriter.WriteEndElement();
			}
			// Written when the group has a non-empty FinishFacilityID, or when m_bUseFENMEROSchema is
			// set and FinishFacilityIdentifier is anything other than "0", null included. In that
			// second case the text is FinishFacilityID's ToString even when it is Guid.Empty.
			if ((m_bUseFENMEROSchema && oWMG.FinishFacilityIdentifier != "0")
				|| (oWMG.FinishFacilityID != System.Guid.Empty))
			{
				oOutwardWriter.WriteStartElement("finishfacilityid", null);
				oOutwardWriter.WriteString(oWMG.FinishFacilityID.ToString());
				oOutwardWriter.WriteEndElement();
			}
			// The overall brickmould sizes are written only when positive, as CDATA holding
			// invariant-culture text, unlike roheight's attribute form.
			if (oWMG.OABrickmouldWidth > 0)
			{
				oOutwardWriter.WriteStartElement("oabrickmouldwidth", null);
				oOutwardWriter.WriteCData(oWMG.OABrickmouldWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.OABrickmouldHeight > 0)
			{
				oOutwardWriter.WriteStartElement("oabrickmouldheight", null);
				oOutwardWriter.WriteCData(oWMG.OABrickmouldHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
			}
			// extrafields is left out only when this is a parent line and the config asks to skip
			// it. With bIsParentLine false it is written whatever the setting.
			if (!bIsParentLine || !oAppConfig.SkipExtraFieldsOnParentLine)
			{
				oOutwardWriter.WriteStartElement("extrafields", null);
				oOutwardWriter.WriteCData(oWMG.ExtraFields.GetSerialization());
				oOutwardWriter.WriteEndElement();
			}
			// customfields is always written, even for an empty collection. Whatever
			// GetSerialization returns becomes its CDATA.
			oOutwardWriter.WriteStartElement("customfields", null);
			oOutwardWriter.WriteCData(oWMG.CustomFieldCollection.GetSerialization());
			oOutwardWriter.WriteEndElement();
			// One windowset element is written per entry in oWMG.WindowSets. An empty list still
			// gives an empty windowsets element.
			oOutwardWriter.WriteStartElement("windowsets", null);
			foreach (AWindowset oWindowset in oWMG.WindowSets)
			{
				// These two stay 0.0 through the whole iteration. As a result brickmould, masonry
				// and rough-opening height and width are written as "0" for every window set.
				double dBrickmouldHeight = 0.0;
				double dBrickmouldWidth = 0.0;
				oOutwardWriter.WriteStartElement("windowset", null);
				oOutwardWriter.WriteStartElement("wsid", null);
				oOutwardWriter.WriteString(oWindowset.WSID.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("numberwide", null);
				oOutwardWriter.WriteString(oWindowset.NumberWide.ToString());
				oOutwardWriter.WriteEndElement();
				// standardid appears only for a non-empty Guid, while standardname below is always
				// written. A reader can count on standardname but not on standardid.
				Guid oStdID = oWindowset.GetStandardID();
				if (oStdID != Guid.Empty)
				{
					oOutwardWriter.WriteStartElement("standardid", null);
					oOutwardWriter.WriteString(oStdID.ToString());
					oOutwardWriter.WriteEndElement();
				}
				oOutwardWriter.WriteStartElement("standardname", null);
				// The status string from WhatIsTheStandardStatus fills standardname, so it is
				// present even when no standard ID was found.
				oOutwardWriter.WriteString(oWindowset.WhatIsTheStandardStatus());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("tiptotiptype", null);
				oOutwardWriter.WriteString(oWindowset.TipToTipType.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("frameheight", null);
				// The frame sizes use the invariant format, unlike the integer-like values above,
				// which use plain ToString.
				oOutwardWriter.WriteString(oWindowset.Height.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("framewidth", null);
				oOutwardWriter.WriteString(oWindowset.Width.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("brickmouldheight", null);
				oOutwardWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("brickmouldwidth", null);
				oOutwardWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("masonryheight", null);
				oOutwardWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("masonrywidth", null);
				oOutwardWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("roughopeningheight", null);
				oOutwardWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("roughopeningwidth", null);
				oOutwardWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteEndElement(); //End Window Set Element
			}
			// Closes windowsets. The windows list follows as a sibling of it rather than nested
			// inside each windowset.
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("windows", null);
			// Windows are flattened across sets in set order and then window order. For example,
			// sets holding 2 and 3 windows give five consecutive window elements.
			foreach (AWindowset oWindowset in oWMG.WindowSets)
			{
				foreach (AWindow oWindow in oWindowset.Windows)
				{
					oOutwardWriter.WriteStartElement("window", null);
					oOutwardWriter.WriteStartElement("id", null);
					oOutwardWriter.WriteString(oWindow.ID.ToString());
					oOutwardWriter.WriteEndElement();
					oOutwardWriter.WriteStartElement("seqid", null);
					oOutwardWriter.WriteString(oWindow.SeqID.ToString());
					oOutwardWriter.WriteEndElement();
					oOutwardWriter.WriteStartElement("seriesname", null);
					// SeriesName is written without an emptiness check, unlike ProductLine and
					// ProductCode below.
					oOutwardWriter.WriteString(oWindow.SeriesName);
					oOutwardWriter.WriteEndElement();
					oOutwardWriter.WriteStartElement("producttype", null);
					oOutwardWriter.WriteString(oWindow.ProductType.ToString());
					oOutwardWriter.WriteEndElement();
					oOutwardWriter.WriteStartElement("productconfiguration", null);
					oOutwardWriter.WriteString(oWindow.ProductConfiguration.ToString());
					oOutwardWriter.WriteEndElement();
					oOutwardWriter.WriteStartElement("shape", null);
					oOutwardWriter.WriteString(oWindow.Shape.ToString());
					oOutwardWriter.WriteEndElement();
					oOutwardWriter.WriteStartElement("baseproducttype", null);
					oOutwardWriter.WriteString(oWindow.BaseProductType.ToString());
					oOutwardWriter.WriteEndElement();
					oOutwardWriter.WriteStartElement("wid", null);
					oOutwardWriter.WriteString(oWindow.WID.ToString());
					oOutwardWriter.WriteEndElement();
					if (oWindow.ProductLine != null && oWindow.ProductLine.Length > 0)
					{
						oOutwardWriter.WriteStartElement("productline", null);
						oOutwardWriter.WriteCData(oWindow.ProductLine);
						oOutwardWriter.WriteEndElement();
					}
					// Written only when true, so the element text is always "True". Its absence
					// means false.
					if (oWindow.Custom )
					{
						oOutwardWriter.WriteStartElement("custom", null);
						oOutwardWriter.WriteString(oWindow.Custom.ToString());
						oOutwardWriter.WriteEndElement();
					}
					if (oWindow.ProductCode != null && oWindow.ProductCode.Length > 0)
					{
						oOutwardWriter.WriteStartElement("productcode", null);
						oOutwardWriter.WriteString(oWindow.ProductCode);
						oOutwardWriter.WriteEndElement();
					}
					// Same rule as for window sets: standardid is omitted when GetStandardID
					// returns Guid.Empty.
					Guid oStdID = oWindow.GetStandardID();
					if (oStdID != Guid.Empty)
					{
						oOutwardWriter.WriteStartElement("standardid", null);
						oOutwardWriter.WriteString(oStdID.ToString());
						oOutwardWriter.WriteEndElement();
					}
					oOutwardWriter.WriteStartElement("assemblytype", null);
					// Convert.ToInt32 makes assemblytype carry the numeric value of AssemblyType,
					// where the neighbouring fields use ToString.
					oOutwardWriter.WriteString(Convert.ToInt32(oWindow.AssemblyType).ToString());
					oOutwardWriter.WriteEndElement();
					if (oWindow.WarehouseLocation != null && oWindow.WarehouseLocation.Length > 0)
					{
						oOutwardWriter.WriteStartElement("warehouselocation", null);
						oOutwardWriter.WriteCData(oWindow.WarehouseLocation);
						oOutwardWriter.WriteEndElement();
					}
					// The interior frame sizes are written only when positive, as CDATA in the
					// invariant format.
					if (oWindow.InteriorFrameWidth > 0)
					{
						oOutwardWriter.WriteStartElement("interiorframewidth", null);
						oOutwardWriter.WriteCData(oWindow.InteriorFrameWidth.ToString(oFormat));
						oOutwardWriter.WriteEndElement();
					}
					if (oWindow.InteriorFrameHeight > 0)
					{
						oOutwardWriter.WriteStartElement("interiorframeheight", null);
						oOutwardWriter.WriteCData(oWindow.InteriorFrameHeight.ToString(oFormat));
						oOutwardWriter.WriteEndElement();
					}
					// customunittype is always written, even when the other optional window fields
					// are missing.
					oOutwardWriter.WriteStartElement("customunittype", null);
					oOutwardWriter.WriteString(oWindow.CustomUnitType);
					oOutwardWriter.WriteEndElement();
					// Closes this window element. The nested loop then moves on to the next
					// window, or to the next set's windows.
					oOutwardWriter.WriteEndElement();
				}
			}
			// These two end calls close windows and then the extradata root, matching the two open
			// starts in that order.
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteEndElement();
			// Flush pushes buffered output into strBuilder. Reading the builder before this could
			// miss the closing text.
			oOutwardWriter.Flush();
			oOutwardWriter.Close();
			return strBuilder.ToString();
		}
		/// <summary>
		/// Same layout as the AWindowGroup overload, with group values read through oWMG.CommonDLL.
		/// It adds SharedCustomAppData, and it lists windows from oWMG.Windows directly instead of
		/// walking each window set.
		/// </summary>
		private String GenerateLineItemExtraData(AMullWindowGroup oWMG, bool bIsParentLine)
		{
			System.Text.StringBuilder strBuilder = new System.Text.StringBuilder();
			System.Xml.XmlWriter oOutwardWriter = System.Xml.XmlWriter.Create(strBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
			oOutwardWriter.WriteStartElement("extradata");
			System.IFormatProvider oFormat = System.Globalization.CultureInfo.InvariantCulture;
			// Non-positive sizes are skipped here just as in the AWindowGroup overload.
			if (oWMG.CommonDLL.ROHeight > 0)
			{
				oOutwardWriter.WriteStartElement("roheight", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.ROHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.ROWidth > 0)
			{
				oOutwardWriter.WriteStartElement("rowidth", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.ROWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
			}
			// Trimmed only for the blank test. A non-blank value is written with its spaces kept.
			if (oWMG.CommonDLL.OverallRO != null && oWMG.CommonDLL.OverallRO.Trim().Length > 0)
			{
				oOutwardWriter.WriteStartElement("overallro", null);
				oOutwardWriter.WriteString(oWMG.CommonDLL.OverallRO);
				oOutwardWriter.WriteEndElement();
			}
			// Each string below is skipped only when null or empty, and otherwise goes into a
			// Value attribute.
			if (oWMG.CommonDLL.OverAllUnitSize != null && oWMG.CommonDLL.OverAllUnitSize.Length > 0)
			{
				oOutwardWriter.WriteStartElement("overallunitsize", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.OverAllUnitSize);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.UValue != null && oWMG.CommonDLL.UValue.Length > 0)
			{
				oOutwardWriter.WriteStartElement("uvalue", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.UValue);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.UValue2 != null && oWMG.CommonDLL.UValue2.Length > 0)
			{
				oOutwardWriter.WriteStartElement("uvalue2", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.UValue2);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.DPRating != null && oWMG.CommonDLL.DPRating.Length > 0)
			{
				oOutwardWriter.WriteStartElement("dprating", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.DPRating);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.SolarHeatGain != null && oWMG.CommonDLL.SolarHeatGain.Length > 0)
			{
				oOutwardWriter.WriteStartElement("solarheatgain", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.SolarHeatGain);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.SolarHeatGain2 != null && oWMG.CommonDLL.SolarHeatGain2.Length > 0)
			{
				oOutwardWriter.WriteStartElement("solarheatgain2", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.SolarHeatGain2);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.VisibleLightTransmittance != null && oWMG.CommonDLL.VisibleLightTransmittance.Length > 0)
			{
				oOutwardWriter.WriteStartElement("visiblelighttransmittance", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.VisibleLightTransmittance);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.VisibleLightTransmittance2 != null && oWMG.CommonDLL.VisibleLightTransmittance2.Length > 0)
			{
				oOutwardWriter.WriteStartElement("visiblelighttransmittance2", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.VisibleLightTransmittance2);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.AirInfiltration1 != null && oWMG.CommonDLL.AirInfiltration1.Length > 0)
			{
				oOutwardWriter.WriteStartElement("airinfiltration1", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.AirInfiltration1);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.AirInfiltration2 != null && oWMG.CommonDLL.AirInfiltration2.Length > 0)
			{
				oOutwardWriter.WriteStartElement("airinfiltration2", null);
				oOutwardWriter.WriteAttributeString("Value", oWMG.CommonDLL.AirInfiltration2);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.LongConfigDescription != null && oWMG.CommonDLL.LongConfigDescription.Length > 0)
			{
				oOutwardWriter.WriteStartElement("longconfigdesc", null);
				oOutwardWriter.WriteCData(oWMG.CommonDLL.LongConfigDescription);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.ShortConfigDescription != null && oWMG.CommonDLL.ShortConfigDescription.Length > 0)
			{
				oOutwardWriter.WriteStartElement("shortconfigdesc", null);
				oOutwardWriter.WriteCData(oWMG.CommonDLL.ShortConfigDescription);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.LongDescription != null && oWMG.CommonDLL.LongDescription.Length > 0)
			{
				oOutwardWriter.WriteStartElement("longdescription", null);
				oOutwardWriter.WriteCData(oWMG.CommonDLL.LongDescription);
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.WarehouseLocation != null && oWMG.CommonDLL.WarehouseLocation.Length > 0)
			{
				oOutwardWriter.WriteStartElement("warehouselocation", null);
				oOutwardWriter.WriteCData(oWMG.CommonDLL.WarehouseLocation);
				oOutwardWriter.WriteEndElement();
			}
			// The same finish facility rule as in the AWindowGroup overload: FinishFacilityID is
			// written whenever either side of this condition holds.
			if ((m_bUseFENMEROSchema && oWMG.CommonDLL.FinishFacilityIdentifier != "0")
				|| (oWMG.CommonDLL.FinishFacilityID != System.Guid.Empty))
			{
				oOutwardWriter.WriteStartElement("finishfacilityid", null);
				oOutwardWriter.WriteString(oWMG.CommonDLL.FinishFacilityID.ToString());
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.OABrickmouldWidth > 0)
			{
				oOutwardWriter.WriteStartElement("oabrickmouldwidth", null);
				oOutwardWriter.WriteCData(oWMG.CommonDLL.OABrickmouldWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.OABrickmouldHeight > 0)
			{
				oOutwardWriter.WriteStartElement("oabrickmouldheight", null);
				oOutwardWriter.WriteCData(oWMG.CommonDLL.OABrickmouldHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
			}
			// extrafields is dropped only for a parent line when the config flag is set.
			if (!bIsParentLine || !oAppConfig.SkipExtraFieldsOnParentLine)
			{
				oOutwardWriter.WriteStartElement("extrafields", null);
				oOutwardWriter.WriteCData(oWMG.CommonDLL.ExtraFields.GetSerialization());
				oOutwardWriter.WriteEndElement();
			}
			// Only this overload writes SharedCustomAppData, and only when it holds at least one
			// entry. Its element name is mixed case, unlike the lowercase siblings.
			if (oWMG.CommonDLL.SharedCustomAppData.Count > 0)
			{
				oOutwardWriter.WriteStartElement("SharedCustomAppData", null);
				oOutwardWriter.WriteCData(oWMG.CommonDLL.SharedCustomAppData.GetSerialization());
				oOutwardWriter.WriteEndElement();
			}
			// customfields is written unconditionally, as in the other overloads.
			oOutwardWriter.WriteStartElement("customfields", null);
			oOutwardWriter.WriteCData(oWMG.CommonDLL.CustomFieldCollection.GetSerialization());
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("windowsets", null);
			// The window sets come from CommonDLL.WindowSets, while the windows below come from
			// oWMG.Windows. The two lists are therefore read from different collections.
			foreach (AWindowset oWindowset in oWMG.CommonDLL.WindowSets)
			{
				// These remain 0.0, so all six size elements for each window set carry "0".
				double dBrickmouldHeight = 0.0;
				double dBrickmouldWidth = 0.0;
				oOutwardWriter.WriteStartElement("windowset", null);
				oOutwardWriter.WriteStartElement("wsid", null);
				oOutwardWriter.WriteString(oWindowset.WSID.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("numberwide", null);
				oOutwardWriter.WriteString(oWindowset.NumberWide.ToString());
				oOutwardWriter.WriteEndElement();
				// standardid is written only for a non-empty Guid, and standardname is always
				// written.
				Guid oStdID = oWindowset.GetStandardID();
				if (oStdID != Guid.Empty)
				{
					oOutwardWriter.WriteStartElement("standardid", null);
					oOutwardWriter.WriteString(oStdID.ToString());
					oOutwardWriter.WriteEndElement();
				}
				oOutwardWriter.WriteStartElement("standardname", null);
				oOutwardWriter.WriteString(oWindowset.WhatIsTheStandardStatus());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("tiptotiptype", null);
				oOutwardWriter.WriteString(oWindowset.TipToTipType.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("frameheight", null);
				oOutwardWriter.WriteString(oWindowset.Height.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("framewidth", null);
				oOutwardWriter.WriteString(oWindowset.Width.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("brickmouldheight", null);
				oOutwardWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("brickmouldwidth", null);
				oOutwardWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("masonryheight", null);
				oOutwardWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("masonrywidth", null);
				oOutwardWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("roughopeningheight", null);
				oOutwardWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("roughopeningwidth", null);
				oOutwardWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteEndElement(); //End Window Set Element
			}
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("windows", null);
			// A single flat loop over oWMG.Windows, without going through the window sets.
			foreach (AWindow oWindow in oWMG.Windows)
			{
				oOutwardWriter.WriteStartElement("window", null);
				oOutwardWriter.WriteStartElement("id", null);
				oOutwardWriter.WriteString(oWindow.ID.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("seqid", null);
				oOutwardWriter.WriteString(oWindow.SeqID.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("seriesname", null);
				oOutwardWriter.WriteString(oWindow.SeriesName);
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("producttype", null);
				oOutwardWriter.WriteString(oWindow.ProductType.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("productconfiguration", null);
				oOutwardWriter.WriteString(oWindow.ProductConfiguration.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("shape", null);
				oOutwardWriter.WriteString(oWindow.Shape.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("baseproducttype", null);
				oOutwardWriter.WriteString(oWindow.BaseProductType.ToString());
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteStartElement("wid", null);
				oOutwardWriter.WriteString(oWindow.WID.ToString());
				oOutwardWriter.WriteEndElement();
				if (oWindow.ProductLine != null && oWindow.ProductLine.Length > 0)
				{
					oOutwardWriter.WriteStartElement("productline", null);
					oOutwardWriter.WriteCData(oWindow.ProductLine);
					oOutwardWriter.WriteEndElement();
				}
				// Equivalent to the plain boolean test in the other overload, so the text is
				// always "True" when present.
				if (oWindow.Custom == true)
				{
					oOutwardWriter.WriteStartElement("custom", null);
					oOutwardWriter.WriteString(oWindow.Custom.ToString());
					oOutwardWriter.WriteEndElement();
				}
				if (oWindow.ProductCode != null && oWindow.ProductCode.Length > 0)
				{
					oOutwardWriter.WriteStartElement("productcode", null);
					oOutwardWriter.WriteString(oWindow.ProductCode);
					oOutwardWriter.WriteEndElement();
				}
				Guid oStdID = oWindow.GetStandardID();
				if (oStdID != Guid.Empty)
				{
					oOutwardWriter.WriteStartElement("standardid", null);
					oOutwardWriter.WriteString(oStdID.ToString());
					oOutwardWriter.WriteEndElement();
				}
				oOutwardWriter.WriteStartElement("assemblytype", null);
				// The numeric value of AssemblyType is written through Convert.ToInt32.
				oOutwardWriter.WriteString(Convert.ToInt32(oWindow.AssemblyType).ToString());
				oOutwardWriter.WriteEndElement();
				if (oWindow.WarehouseLocation != null && oWindow.WarehouseLocation.Length > 0)
				{
					oOutwardWriter.WriteStartElement("warehouselocation", null);
					oOutwardWriter.WriteCData(oWindow.WarehouseLocation);
					oOutwardWriter.WriteEndElement();
				}
				// The interior frame sizes are written only when positive, as invariant-format
				// CDATA.
				if (oWindow.InteriorFrameWidth > 0)
				{
					oOutwardWriter.WriteStartElement("interiorframewidth", null);
					oOutwardWriter.WriteCData(oWindow.InteriorFrameWidth.ToString(oFormat));
					oOutwardWriter.WriteEndElement();
				}
				if (oWindow.InteriorFrameHeight > 0)
				{
					oOutwardWriter.WriteStartElement("interiorframeheight", null);
					oOutwardWriter.WriteCData(oWindow.InteriorFrameHeight.ToString(oFormat));
					oOutwardWriter.WriteEndElement();
				}
				oOutwardWriter.WriteStartElement("customunittype", null);
				oOutwardWriter.WriteString(oWindow.CustomUnitType);
				oOutwardWriter.WriteEndElement();
				oOutwardWriter.WriteEndElement();
			}
			// Closes windows and then the extradata root before the flush.
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.Flush();
			oOutwardWriter.Close();
			return strBuilder.ToString();
		}
		/// <summary>
		/// Writes every group-level element with no null, empty or positive-value checks. For
		/// example, a zero ROHeight still produces roheight with Value "0". There is no overallro
		/// or SharedCustomAppData, and windowsets and windows stay empty.
		/// </summary>
		private String GenerateLineItemExtraData(MIREVELCommon CommonDLL, bool bIsParentLine)
		{
			System.Text.StringBuilder strBuilder = new System.Text.StringBuilder();
			System.Xml.XmlWriter oOutwardWriter = System.Xml.XmlWriter.Create(strBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
			oOutwardWriter.WriteStartElement("extradata");
			System.IFormatProvider oFormat = System.Globalization.CultureInfo.InvariantCulture;
			oOutwardWriter.WriteStartElement("roheight", null);
			// The sizes still use the invariant format, so the text stays the same across machine
			// cultures.
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.ROHeight.ToString(oFormat));
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("rowidth", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.ROWidth.ToString(oFormat));
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("overallunitsize", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.OverAllUnitSize);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("uvalue", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.UValue);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("uvalue2", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.UValue2);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("dprating", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.DPRating);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("solarheatgain", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.SolarHeatGain);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("solarheatgain2", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.SolarHeatGain2);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("visiblelighttransmittance", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.VisibleLightTransmittance);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("visiblelighttransmittance2", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.VisibleLightTransmittance2);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("airinfiltration1", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.AirInfiltration1);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("airinfiltration2", null);
			oOutwardWriter.WriteAttributeString("Value", CommonDLL.AirInfiltration2);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("longconfigdesc", null);
			// The descriptions and warehouse location go into CDATA even when they are empty
			// strings.
			oOutwardWriter.WriteCData(CommonDLL.LongConfigDescription);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("shortconfigdesc", null);
			oOutwardWriter.WriteCData(CommonDLL.ShortConfigDescription);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("longdescription", null);
			oOutwardWriter.WriteCData(CommonDLL.LongDescription);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("warehouselocation", null);
			oOutwardWriter.WriteCData(CommonDLL.WarehouseLocation);
			oOutwardWriter.WriteEndElement();
			// FinishFacilityID is written without the empty-Guid or schema test used by the other
			// overloads.
			oOutwardWriter.WriteStartElement("finishfacilityid", null);
			oOutwardWriter.WriteString(CommonDLL.FinishFacilityID.ToString());
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("oabrickmouldwidth", null);
			oOutwardWriter.WriteCData(CommonDLL.OABrickmouldWidth.ToString(oFormat));
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("oabrickmouldheight", null);
			oOutwardWriter.WriteCData(CommonDLL.OABrickmouldHeight.ToString(oFormat));
			oOutwardWriter.WriteEndElement();
			// The same parent-line rule for extrafields as the other overloads.
			if (!bIsParentLine || !oAppConfig.SkipExtraFieldsOnParentLine)
			{
				oOutwardWriter.WriteStartElement("extrafields", null);
				oOutwardWriter.WriteCData(CommonDLL.ExtraFields.GetSerialization());
				oOutwardWriter.WriteEndElement();
			}
			oOutwardWriter.WriteStartElement("customfields", null);
			oOutwardWriter.WriteCData(CommonDLL.CustomFieldCollection.GetSerialization());
			oOutwardWriter.WriteEndElement();
			// Empty windowsets and windows elements keep the same outline as the other overloads,
			// so a reader finds both lists present.
			oOutwardWriter.WriteStartElement("windowsets", null);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteStartElement("windows", null);
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.WriteEndElement();
			oOutwardWriter.Flush();
			oOutwardWriter.Close();
			return strBuilder.ToString();
		}
		/// <summary>
		/// Adds the modifier lists of common onto the caller's running values through ref.
		/// listPrice, customerListPrice and Cost keep their incoming amounts and grow, while
		/// discountedPrice is replaced outright.
		/// </summary>
		private void CalculatePrice(ref float listPrice, ref float discountedPrice, ref float customerListPrice, ref double Cost, MIREVELCommon common)
		{
			// Each pricing modifier is added to the incoming listPrice. A null Value adds 0
			// through Convert.ToSingle.
			foreach (clsNameValueVisible oPricingModifer in common.PricingModifiers)
			{
				listPrice += Convert.ToSingle(oPricingModifer.Value);
			}
			// Discounts are summed from zero rather than taken from any ref value.
			float discount = 0;
			foreach (clsNameValueVisible oDiscount in common.Discounts)
			{
				discount += Convert.ToSingle(oDiscount.Value);
			}
			// Derived from listPrice after its modifiers. For example, list 100 with modifiers 10
			// and 5 gives 115, and discounts totalling 20 give 95. With no discounts it equals the
			// modified list price.
			discountedPrice = listPrice - discount;
			// The customer list price gets only its own modifiers; discounts are not taken off it.
			foreach (clsNameValueVisible oCustomerPricingModifer in common.CustomerPricingModifiers)
			{
				customerListPrice += Convert.ToSingle(oCustomerPricingModifer.Value);
			}
			foreach (clsNameValueVisible oCostModifer in common.CostModifiers)
			{
				// double.Parse reads Value with the current culture and throws on null or
				// unparseable text. Because the earlier sums went straight into the ref arguments,
				// the caller then keeps those partial updates.
				Cost += double.Parse(oCostModifer.Value);
			}
		}
		#endregion
	}
}
