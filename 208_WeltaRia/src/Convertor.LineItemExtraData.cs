/*
 * Serializes a window group, a mull window group or a bare MIREVELCommon into an "extradata" XML
 * string for a line item, and folds a MIREVELCommon's modifier lists into running prices. Each
 * GenerateLineItemExtraData overload builds its document in a StringBuilder through one XmlWriter.
 * The order is group-level values first, then extrafields and customfields, then a windowsets list
 * and a flat windows list. The two group overloads leave out empty or non-positive values. The
 * MIREVELCommon overload writes every group-level element and leaves both lists empty. All three
 * consult oAppConfig.SkipExtraFieldsOnParentLine, and the group overloads also read
 * m_bUseFENMEROSchema, both held on Convertor.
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
		/// Builds the extradata XML for an AWindowGroup; bIsParentLine only decides whether
		/// extrafields is written. Optional elements are left out when the string is null or empty
		/// or the number is not above zero, so a reader must treat a missing element as unset.
		/// Windows are gathered by walking each window set's Windows in turn, so the windows list
		/// follows window-set order.
		/// </summary>
		private String GenerateLineItemExtraData(AWindowGroup oWMG, bool bIsParentLine)
		{
			System.Text.StringBuilder strBuilder = new System.Text.StringBuilder();
			// The writer appends straight into strBuilder, and the text is only complete after the
			// flush and close at the end, so the builder must not be read before then.
			System.Xml.XmlWriter oXMLWriter = System.Xml.XmlWriter.Create(strBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
			oXMLWriter.WriteStartElement("extradata");
			// Invariant culture keeps numeric text independent of the machine: a height of 36.5 is
			// written as 36.5 even where the thread culture would produce 36,5.
			System.IFormatProvider oFormat = System.Globalization.CultureInfo.InvariantCulture;
			// Zero or negative dimensions count as unset and produce no element at all.
			if (oWMG.ROHeight > 0)
			{
				oXMLWriter.WriteStartElement("roheight", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.ROHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.ROWidth > 0)
			{
				oXMLWriter.WriteStartElement("rowidth", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.ROWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
			}
			// Only this string is trimmed before the length test, so a whitespace-only OverallRO
			// is skipped. A single space in any of the string checks below is still written, for
			// example as Value=" ".
			if (oWMG.OverallRO != null && oWMG.OverallRO.Trim().Length > 0)
			{
				oXMLWriter.WriteStartElement("overallro", null);
				// Unlike its neighbours, this value goes into escaped element text rather than a
				// Value attribute.
				oXMLWriter.WriteString(oWMG.OverallRO);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.OverAllUnitSize != null && oWMG.OverAllUnitSize.Length > 0)
			{
				oXMLWriter.WriteStartElement("overallunitsize", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.OverAllUnitSize);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.UValue != null && oWMG.UValue.Length > 0)
			{
				oXMLWriter.WriteStartElement("uvalue", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.UValue);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.UValue2 != null && oWMG.UValue2.Length > 0)
			{
				oXMLWriter.WriteStartElement("uvalue2", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.UValue2);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.DPRating != null && oWMG.DPRating.Length > 0)
			{
				oXMLWriter.WriteStartElement("dprating", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.DPRating);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.SolarHeatGain != null && oWMG.SolarHeatGain.Length > 0)
			{
				oXMLWriter.WriteStartElement("solarheatgain", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.SolarHeatGain);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.SolarHeatGain2 != null && oWMG.SolarHeatGain2.Length > 0)
			{
				oXMLWriter.WriteStartElement("solarheatgain2", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.SolarHeatGain2);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.VisibleLightTransmittance != null && oWMG.VisibleLightTransmittance.Length > 0)
			{
				oXMLWriter.WriteStartElement("visiblelighttransmittance", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.VisibleLightTransmittance);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.VisibleLightTransmittance2 != null && oWMG.VisibleLightTransmittance2.Length > 0)
			{
				oXMLWriter.WriteStartElement("visiblelighttransmittance2", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.VisibleLightTransmittance2);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.AirInfiltration1 != null && oWMG.AirInfiltration1.Length > 0)
			{
				oXMLWriter.WriteStartElement("airinfiltration1", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.AirInfiltration1);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.AirInfiltration2 != null && oWMG.AirInfiltration2.Length > 0)
			{
				oXMLWriter.WriteStartElement("airinfiltration2", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.AirInfiltration2);
				oXMLWriter.WriteEndElement();
			}
			// The description and location texts are placed in CDATA sections, so their content is
			// carried as written rather than entity-escaped.
			if (oWMG.LongConfigDescription != null && oWMG.LongConfigDescription.Length > 0)
			{
				oXMLWriter.WriteStartElement("longconfigdesc", null);
				oXMLWriter.WriteCData(oWMG.LongConfigDescription);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.ShortConfigDescription != null && oWMG.ShortConfigDescription.Length > 0)
			{
				oXMLWriter.WriteStartElement("shortconfigdesc", null);
				oXMLWriter.WriteCData(oWMG.ShortConfigDescription);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.LongDescription != null && oWMG.LongDescription.Length > 0)
			{
				oXMLWriter.WriteStartElement("longdescription", null);
				oXMLWriter.WriteCData(oWMG.LongDescription);   
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.WarehouseLocation != null && oWMG.WarehouseLocation.Length > 0)
			{
				oXMLWriter.WriteStartElement("warehouselocation", null);
				oXMLWriter.WriteCData(oWMG.WarehouseLocation);
				oXMLWriter.WriteEndElement();
			}
			// Written when the group has a non-empty FinishFacilityID, or when m_bUseFENMEROSchema is
			// set and FinishFacilityIdentifier is anything other than "0", null included. In that
			// second case the text is FinishFacilityID's ToString even when it is Guid.Empty.
			if ((m_bUseFENMEROSchema && oWMG.FinishFacilityIdentifier != "0")
				|| (oWMG.FinishFacilityID != System.Guid.Empty))
			{
				oXMLWriter.WriteStartElement("finishfacilityid", null);
				oXMLWriter.WriteString(oWMG.FinishFacilityID.ToString());
				oXMLWriter.WriteEndElement();
			}
			// The overall brickmould sizes are numbers but go into CDATA element content, not a
			// Value attribute like roheight, so a reader must look in the element body.
			if (oWMG.OABrickmouldWidth > 0)
			{
				oXMLWriter.WriteStartElement("oabrickmouldwidth", null);
				oXMLWriter.WriteCData(oWMG.OABrickmouldWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.OABrickmouldHeight > 0)
			{
				oXMLWriter.WriteStartElement("oabrickmouldheight", null);
				oXMLWriter.WriteCData(oWMG.OABrickmouldHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
			}
			// Extra fields are dropped only when this is a parent line and the configuration asks
			// to skip them. A child line (false) always gets them, and a parent line still gets
			// them when SkipExtraFieldsOnParentLine is false.
			if (!bIsParentLine || !oAppConfig.SkipExtraFieldsOnParentLine)
			{
				oXMLWriter.WriteStartElement("extrafields", null);
				// The collection is serialized to text and embedded as CDATA, not as nested XML
				// elements.
				oXMLWriter.WriteCData(oWMG.ExtraFields.GetSerialization());
				oXMLWriter.WriteEndElement();
			}
			// Custom fields are written on every call, whatever the collection holds.
			oXMLWriter.WriteStartElement("customfields", null);
			oXMLWriter.WriteCData(oWMG.CustomFieldCollection.GetSerialization());
			oXMLWriter.WriteEndElement();
			// The windowsets element stays open across the loop and gets one windowset child per
			// set; an empty WindowSets yields an empty windowsets element.
			oXMLWriter.WriteStartElement("windowsets", null);
			foreach (AWindowset oWindowset in oWMG.WindowSets)
			{
				double dBrickmouldHeight = 0.0;
				double dBrickmouldWidth = 0.0;
				// Each windowset holds a fixed sequence of children, in which standardid is the
				// only optional one.
				oXMLWriter.WriteStartElement("windowset", null);
				oXMLWriter.WriteStartElement("wsid", null);
				oXMLWriter.WriteString(oWindowset.WSID.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("numberwide", null);
				oXMLWriter.WriteString(oWindowset.NumberWide.ToString());
				oXMLWriter.WriteEndElement();
				// standardid is omitted when the set reports Guid.Empty, but standardname below is
				// written in every case.
				Guid oStdID = oWindowset.GetStandardID();
				if (oStdID != Guid.Empty)
				{
					oXMLWriter.WriteStartElement("standardid", null);
					oXMLWriter.WriteString(oStdID.ToString());
					oXMLWriter.WriteEndElement();
				}
				oXMLWriter.WriteStartElement("standardname", null);
				oXMLWriter.WriteString(oWindowset.WhatIsTheStandardStatus());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("tiptotiptype", null);
				oXMLWriter.WriteString(oWindowset.TipToTipType.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("frameheight", null);
				oXMLWriter.WriteString(oWindowset.Height.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("framewidth", null);
				oXMLWriter.WriteString(oWindowset.Width.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("brickmouldheight", null);
				oXMLWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("brickmouldwidth", null);
				oXMLWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("masonryheight", null);
				oXMLWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("masonrywidth", null);
				oXMLWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("roughopeningheight", null);
				oXMLWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("roughopeningwidth", null);
				oXMLWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteEndElement(); //End Window Set Element
			}
			// Closes windowsets. Start and end calls must stay balanced, because WriteEndElement
			// closes the innermost open element.
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("windows", null);
			// The group's windows are reached only through its window sets. Every window of the
			// first set is emitted, then every window of the next, flattening two levels into one
			// windows list.
			foreach (AWindowset oWindowset in oWMG.WindowSets)
			{
				foreach (AWindow oWindow in oWindowset.Windows)
				{
					// Each window is a fixed sequence of children. productline, custom,
					// productcode, standardid, warehouselocation and the interior frame sizes
					// appear only when set.
					oXMLWriter.WriteStartElement("window", null);
					oXMLWriter.WriteStartElement("id", null);
					oXMLWriter.WriteString(oWindow.ID.ToString());
					oXMLWriter.WriteEndElement();
					oXMLWriter.WriteStartElement("seqid", null);
					oXMLWriter.WriteString(oWindow.SeqID.ToString());
					oXMLWriter.WriteEndElement();
					oXMLWriter.WriteStartElement("seriesname", null);
					oXMLWriter.WriteString(oWindow.SeriesName);
					oXMLWriter.WriteEndElement();
					oXMLWriter.WriteStartElement("producttype", null);
					oXMLWriter.WriteString(oWindow.ProductType.ToString());
					oXMLWriter.WriteEndElement();
					oXMLWriter.WriteStartElement("productconfiguration", null);
					oXMLWriter.WriteString(oWindow.ProductConfiguration.ToString());
					oXMLWriter.WriteEndElement();
					oXMLWriter.WriteStartElement("shape", null);
					oXMLWriter.WriteString(oWindow.Shape.ToString());
					oXMLWriter.WriteEndElement();
					oXMLWriter.WriteStartElement("baseproducttype", null);
					oXMLWriter.WriteString(oWindow.BaseProductType.ToString());
					oXMLWriter.WriteEndElement();
					oXMLWriter.WriteStartElement("wid", null);
					oXMLWriter.WriteString(oWindow.WID.ToString());
					oXMLWriter.WriteEndElement();
					if (oWindow.ProductLine != null && oWindow.ProductLine.Length > 0)
					{
						oXMLWriter.WriteStartElement("productline", null);
						oXMLWriter.WriteCData(oWindow.ProductLine);
						oXMLWriter.WriteEndElement();
					}
					// Custom is emitted only when true, so its text is always True and an absent
					// element means false.
					if (oWindow.Custom )
					{
						oXMLWriter.WriteStartElement("custom", null);
						oXMLWriter.WriteString(oWindow.Custom.ToString());
						oXMLWriter.WriteEndElement();
					}
					if (oWindow.ProductCode != null && oWindow.ProductCode.Length > 0)
					{
						oXMLWriter.WriteStartElement("productcode", null);
						oXMLWriter.WriteString(oWindow.ProductCode);
						oXMLWriter.WriteEndElement();
					}
					// Same Guid.Empty rule as for window sets: no standardid element when the
					// window has no standard.
					Guid oStdID = oWindow.GetStandardID();
					if (oStdID != Guid.Empty)
					{
						oXMLWriter.WriteStartElement("standardid", null);
						oXMLWriter.WriteString(oStdID.ToString());
						oXMLWriter.WriteEndElement();
					}
					oXMLWriter.WriteStartElement("assemblytype", null);
					// Converted to Int32 before writing, so the text is a plain integer.
					oXMLWriter.WriteString(Convert.ToInt32(oWindow.AssemblyType).ToString());
					oXMLWriter.WriteEndElement();
					if (oWindow.WarehouseLocation != null && oWindow.WarehouseLocation.Length > 0)
					{
						oXMLWriter.WriteStartElement("warehouselocation", null);
						oXMLWriter.WriteCData(oWindow.WarehouseLocation);
						oXMLWriter.WriteEndElement();
					}
					// Interior frame sizes follow the positive-only rule of the group dimensions
					// and go into invariant-culture CDATA.
					if (oWindow.InteriorFrameWidth > 0)
					{
						oXMLWriter.WriteStartElement("interiorframewidth", null);
						oXMLWriter.WriteCData(oWindow.InteriorFrameWidth.ToString(oFormat));
						oXMLWriter.WriteEndElement();
					}
					if (oWindow.InteriorFrameHeight > 0)
					{
						oXMLWriter.WriteStartElement("interiorframeheight", null);
						oXMLWriter.WriteCData(oWindow.InteriorFrameHeight.ToString(oFormat));
						oXMLWriter.WriteEndElement();
					}
					// customunittype is written for every window, with no empty check.
					oXMLWriter.WriteStartElement("customunittype", null);
					oXMLWriter.WriteString(oWindow.CustomUnitType);
					oXMLWriter.WriteEndElement();
					oXMLWriter.WriteEndElement();
				}
			}
			// Closes the windows element opened before the nested loops.
			oXMLWriter.WriteEndElement();
			// Closes the root extradata element opened at the start.
			oXMLWriter.WriteEndElement();
			// Flush and Close push all buffered output into strBuilder. Reading the builder before
			// this point would give incomplete XML.
			oXMLWriter.Flush();
			oXMLWriter.Close();
			return strBuilder.ToString();
		}
		/// <summary>
		/// Mull-group overload: same group-level elements and inclusion rules as the AWindowGroup
		/// version, read through oWMG.CommonDLL, plus an optional SharedCustomAppData block. Window
		/// sets come from CommonDLL. The windows list comes from oWMG.Windows directly instead of
		/// walking each window set.
		/// </summary>
		private String GenerateLineItemExtraData(AMullWindowGroup oWMG, bool bIsParentLine)
		{
			System.Text.StringBuilder strBuilder = new System.Text.StringBuilder();
			System.Xml.XmlWriter oXMLWriter = System.Xml.XmlWriter.Create(strBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
			oXMLWriter.WriteStartElement("extradata");
			System.IFormatProvider oFormat = System.Globalization.CultureInfo.InvariantCulture;
			if (oWMG.CommonDLL.ROHeight > 0)
			{
				oXMLWriter.WriteStartElement("roheight", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.ROHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.ROWidth > 0)
			{
				oXMLWriter.WriteStartElement("rowidth", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.ROWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.OverallRO != null && oWMG.CommonDLL.OverallRO.Trim().Length > 0)
			{
				oXMLWriter.WriteStartElement("overallro", null);
				oXMLWriter.WriteString(oWMG.CommonDLL.OverallRO);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.OverAllUnitSize != null && oWMG.CommonDLL.OverAllUnitSize.Length > 0)
			{
				oXMLWriter.WriteStartElement("overallunitsize", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.OverAllUnitSize);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.UValue != null && oWMG.CommonDLL.UValue.Length > 0)
			{
				oXMLWriter.WriteStartElement("uvalue", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.UValue);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.UValue2 != null && oWMG.CommonDLL.UValue2.Length > 0)
			{
				oXMLWriter.WriteStartElement("uvalue2", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.UValue2);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.DPRating != null && oWMG.CommonDLL.DPRating.Length > 0)
			{
				oXMLWriter.WriteStartElement("dprating", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.DPRating);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.SolarHeatGain != null && oWMG.CommonDLL.SolarHeatGain.Length > 0)
			{
				oXMLWriter.WriteStartElement("solarheatgain", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.SolarHeatGain);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.SolarHeatGain2 != null && oWMG.CommonDLL.SolarHeatGain2.Length > 0)
			{
				oXMLWriter.WriteStartElement("solarheatgain2", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.SolarHeatGain2);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.VisibleLightTransmittance != null && oWMG.CommonDLL.VisibleLightTransmittance.Length > 0)
			{
				oXMLWriter.WriteStartElement("visiblelighttransmittance", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.VisibleLightTransmittance);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.VisibleLightTransmittance2 != null && oWMG.CommonDLL.VisibleLightTransmittance2.Length > 0)
			{
				oXMLWriter.WriteStartElement("visiblelighttransmittance2", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.VisibleLightTransmittance2);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.AirInfiltration1 != null && oWMG.CommonDLL.AirInfiltration1.Length > 0)
			{
				oXMLWriter.WriteStartElement("airinfiltration1", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.AirInfiltration1);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.AirInfiltration2 != null && oWMG.CommonDLL.AirInfiltration2.Length > 0)
			{
				oXMLWriter.WriteStartElement("airinfiltration2", null);
				oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.AirInfiltration2);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.LongConfigDescription != null && oWMG.CommonDLL.LongConfigDescription.Length > 0)
			{
				oXMLWriter.WriteStartElement("longconfigdesc", null);
				oXMLWriter.WriteCData(oWMG.CommonDLL.LongConfigDescription);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.ShortConfigDescription != null && oWMG.CommonDLL.ShortConfigDescription.Length > 0)
			{
				oXMLWriter.WriteStartElement("shortconfigdesc", null);
				oXMLWriter.WriteCData(oWMG.CommonDLL.ShortConfigDescription);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.LongDescription != null && oWMG.CommonDLL.LongDescription.Length > 0)
			{
				oXMLWriter.WriteStartElement("longdescription", null);
				oXMLWriter.WriteCData(oWMG.CommonDLL.LongDescription);
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.WarehouseLocation != null && oWMG.CommonDLL.WarehouseLocation.Length > 0)
			{
				oXMLWriter.WriteStartElement("warehouselocation", null);
				oXMLWriter.WriteCData(oWMG.CommonDLL.WarehouseLocation);
				oXMLWriter.WriteEndElement();
			}
			// Same FinishFacilityID rule as in the AWindowGroup overload, applied to CommonDLL's
			// values.
			if ((m_bUseFENMEROSchema && oWMG.CommonDLL.FinishFacilityIdentifier != "0")
				|| (oWMG.CommonDLL.FinishFacilityID != System.Guid.Empty))
			{
				oXMLWriter.WriteStartElement("finishfacilityid", null);
				oXMLWriter.WriteString(oWMG.CommonDLL.FinishFacilityID.ToString());
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.OABrickmouldWidth > 0)
			{
				oXMLWriter.WriteStartElement("oabrickmouldwidth", null);
				oXMLWriter.WriteCData(oWMG.CommonDLL.OABrickmouldWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
			}
			if (oWMG.CommonDLL.OABrickmouldHeight > 0)
			{
				oXMLWriter.WriteStartElement("oabrickmouldheight", null);
				oXMLWriter.WriteCData(oWMG.CommonDLL.OABrickmouldHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
			}
			if (!bIsParentLine || !oAppConfig.SkipExtraFieldsOnParentLine)
			{
				oXMLWriter.WriteStartElement("extrafields", null);
				oXMLWriter.WriteCData(oWMG.CommonDLL.ExtraFields.GetSerialization());
				oXMLWriter.WriteEndElement();
			}
			// Only this overload writes SharedCustomAppData, and only when the collection has at
			// least one entry. It sits between extrafields and customfields.
			if (oWMG.CommonDLL.SharedCustomAppData.Count > 0)
			{
				oXMLWriter.WriteStartElement("SharedCustomAppData", null);
				oXMLWriter.WriteCData(oWMG.CommonDLL.SharedCustomAppData.GetSerialization());
				oXMLWriter.WriteEndElement();
			}
			oXMLWriter.WriteStartElement("customfields", null);
			oXMLWriter.WriteCData(oWMG.CommonDLL.CustomFieldCollection.GetSerialization());
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("windowsets", null);
			// Each windowset child has the same layout and optional standardid as in the
			// AWindowGroup overload.
			foreach (AWindowset oWindowset in oWMG.CommonDLL.WindowSets)
			{
				double dBrickmouldHeight = 0.0;
				double dBrickmouldWidth = 0.0;
				oXMLWriter.WriteStartElement("windowset", null);
				oXMLWriter.WriteStartElement("wsid", null);
				oXMLWriter.WriteString(oWindowset.WSID.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("numberwide", null);
				oXMLWriter.WriteString(oWindowset.NumberWide.ToString());
				oXMLWriter.WriteEndElement();
				Guid oStdID = oWindowset.GetStandardID();
				if (oStdID != Guid.Empty)
				{
					oXMLWriter.WriteStartElement("standardid", null);
					oXMLWriter.WriteString(oStdID.ToString());
					oXMLWriter.WriteEndElement();
				}
				oXMLWriter.WriteStartElement("standardname", null);
				oXMLWriter.WriteString(oWindowset.WhatIsTheStandardStatus());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("tiptotiptype", null);
				oXMLWriter.WriteString(oWindowset.TipToTipType.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("frameheight", null);
				oXMLWriter.WriteString(oWindowset.Height.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("framewidth", null);
				oXMLWriter.WriteString(oWindowset.Width.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("brickmouldheight", null);
				oXMLWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("brickmouldwidth", null);
				oXMLWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("masonryheight", null);
				oXMLWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("masonrywidth", null);
				oXMLWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("roughopeningheight", null);
				oXMLWriter.WriteString(dBrickmouldHeight.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("roughopeningwidth", null);
				oXMLWriter.WriteString(dBrickmouldWidth.ToString(oFormat));
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteEndElement(); //End Window Set Element
			}
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("windows", null);
			// A single loop over the group's own Windows collection. Unlike the AWindowGroup
			// overload, nothing is read from the window sets here, so the order is that of
			// oWMG.Windows.
			foreach (AWindow oWindow in oWMG.Windows)
			{
				oXMLWriter.WriteStartElement("window", null);
				oXMLWriter.WriteStartElement("id", null);
				oXMLWriter.WriteString(oWindow.ID.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("seqid", null);
				oXMLWriter.WriteString(oWindow.SeqID.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("seriesname", null);
				oXMLWriter.WriteString(oWindow.SeriesName);
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("producttype", null);
				oXMLWriter.WriteString(oWindow.ProductType.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("productconfiguration", null);
				oXMLWriter.WriteString(oWindow.ProductConfiguration.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("shape", null);
				oXMLWriter.WriteString(oWindow.Shape.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("baseproducttype", null);
				oXMLWriter.WriteString(oWindow.BaseProductType.ToString());
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteStartElement("wid", null);
				oXMLWriter.WriteString(oWindow.WID.ToString());
				oXMLWriter.WriteEndElement();
				if (oWindow.ProductLine != null && oWindow.ProductLine.Length > 0)
				{
					oXMLWriter.WriteStartElement("productline", null);
					oXMLWriter.WriteCData(oWindow.ProductLine);
					oXMLWriter.WriteEndElement();
				}
				// As in the other overload, custom appears only for true and its text is then
				// True.
				if (oWindow.Custom == true)
				{
					oXMLWriter.WriteStartElement("custom", null);
					oXMLWriter.WriteString(oWindow.Custom.ToString());
					oXMLWriter.WriteEndElement();
				}
				if (oWindow.ProductCode != null && oWindow.ProductCode.Length > 0)
				{
					oXMLWriter.WriteStartElement("productcode", null);
					oXMLWriter.WriteString(oWindow.ProductCode);
					oXMLWriter.WriteEndElement();
				}
				Guid oStdID = oWindow.GetStandardID();
				if (oStdID != Guid.Empty)
				{
					oXMLWriter.WriteStartElement("standardid", null);
					oXMLWriter.WriteString(oStdID.ToString());
					oXMLWriter.WriteEndElement();
				}
				oXMLWriter.WriteStartElement("assemblytype", null);
				oXMLWriter.WriteString(Convert.ToInt32(oWindow.AssemblyType).ToString());
				oXMLWriter.WriteEndElement();
				if (oWindow.WarehouseLocation != null && oWindow.WarehouseLocation.Length > 0)
				{
					oXMLWriter.WriteStartElement("warehouselocation", null);
					oXMLWriter.WriteCData(oWindow.WarehouseLocation);
					oXMLWriter.WriteEndElement();
				}
				if (oWindow.InteriorFrameWidth > 0)
				{
					oXMLWriter.WriteStartElement("interiorframewidth", null);
					oXMLWriter.WriteCData(oWindow.InteriorFrameWidth.ToString(oFormat));
					oXMLWriter.WriteEndElement();
				}
				if (oWindow.InteriorFrameHeight > 0)
				{
					oXMLWriter.WriteStartElement("interiorframeheight", null);
					oXMLWriter.WriteCData(oWindow.InteriorFrameHeight.ToString(oFormat));
					oXMLWriter.WriteEndElement();
				}
				oXMLWriter.WriteStartElement("customunittype", null);
				oXMLWriter.WriteString(oWindow.CustomUnitType);
				oXMLWriter.WriteEndElement();
				oXMLWriter.WriteEndElement();
			}
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteEndElement();
			oXMLWriter.Flush();
			oXMLWriter.Close();
			return strBuilder.ToString();
		}
		/// <summary>
		/// Writes every group-level element without checks, so a zero ROHeight still gives
		/// Value="0" and FinishFacilityID is written even when it is Guid.Empty.
		/// m_bUseFENMEROSchema is not read, and overallro is not written by this overload. Only
		/// extrafields stays conditional, under the same parent-line rule.
		/// </summary>
		private String GenerateLineItemExtraData(MIREVELCommon CommonDLL, bool bIsParentLine)
		{
			System.Text.StringBuilder strBuilder = new System.Text.StringBuilder();
			System.Xml.XmlWriter oXMLWriter = System.Xml.XmlWriter.Create(strBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
			oXMLWriter.WriteStartElement("extradata");
			System.IFormatProvider oFormat = System.Globalization.CultureInfo.InvariantCulture;
			oXMLWriter.WriteStartElement("roheight", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.ROHeight.ToString(oFormat));
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("rowidth", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.ROWidth.ToString(oFormat));
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("overallunitsize", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.OverAllUnitSize);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("uvalue", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.UValue);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("uvalue2", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.UValue2);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("dprating", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.DPRating);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("solarheatgain", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.SolarHeatGain);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("solarheatgain2", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.SolarHeatGain2);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("visiblelighttransmittance", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.VisibleLightTransmittance);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("visiblelighttransmittance2", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.VisibleLightTransmittance2);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("airinfiltration1", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.AirInfiltration1);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("airinfiltration2", null);
			oXMLWriter.WriteAttributeString("Value", CommonDLL.AirInfiltration2);
			oXMLWriter.WriteEndElement();
			// These CDATA sections are written whatever the source text holds, including empty
			// text.
			oXMLWriter.WriteStartElement("longconfigdesc", null);
			oXMLWriter.WriteCData(CommonDLL.LongConfigDescription);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("shortconfigdesc", null);
			oXMLWriter.WriteCData(CommonDLL.ShortConfigDescription);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("longdescription", null);
			oXMLWriter.WriteCData(CommonDLL.LongDescription);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("warehouselocation", null);
			oXMLWriter.WriteCData(CommonDLL.WarehouseLocation);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("finishfacilityid", null);
			oXMLWriter.WriteString(CommonDLL.FinishFacilityID.ToString());
			oXMLWriter.WriteEndElement();
			// Brickmould sizes are CDATA here too, and a zero size is written as 0 instead of
			// being left out.
			oXMLWriter.WriteStartElement("oabrickmouldwidth", null);
			oXMLWriter.WriteCData(CommonDLL.OABrickmouldWidth.ToString(oFormat));
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("oabrickmouldheight", null);
			oXMLWriter.WriteCData(CommonDLL.OABrickmouldHeight.ToString(oFormat));
			oXMLWriter.WriteEndElement();
			if (!bIsParentLine || !oAppConfig.SkipExtraFieldsOnParentLine)
			{
				oXMLWriter.WriteStartElement("extrafields", null);
				oXMLWriter.WriteCData(CommonDLL.ExtraFields.GetSerialization());
				oXMLWriter.WriteEndElement();
			}
			oXMLWriter.WriteStartElement("customfields", null);
			oXMLWriter.WriteCData(CommonDLL.CustomFieldCollection.GetSerialization());
			oXMLWriter.WriteEndElement();
			// Both lists are written as empty elements, keeping the same element layout as the
			// other overloads but with no set or window children.
			oXMLWriter.WriteStartElement("windowsets", null);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteStartElement("windows", null);
			oXMLWriter.WriteEndElement();
			oXMLWriter.WriteEndElement();
			oXMLWriter.Flush();
			oXMLWriter.Close();
			return strBuilder.ToString();
		}
		/// <summary>
		/// Adds the common object's pricing, customer pricing and cost modifiers onto the caller's
		/// running listPrice, customerListPrice and Cost. discountedPrice is replaced with the
		/// modified listPrice minus the summed discounts. Example: listPrice 100 with modifiers 10
		/// and 5 becomes 115; discounts 12 and 8 sum to 20, so discountedPrice becomes 95 whatever
		/// it held on entry.
		/// </summary>
		private void CalculatePrice(ref float listPrice, ref float discountedPrice, ref float customerListPrice, ref double Cost, MIREVELCommon common)
		{
			// Values are converted one by one. A value that cannot be converted throws part way
			// through, and because the prices are passed by ref, every update already made stays
			// with the caller.
			foreach (clsNameValueVisible oPricingModifer in common.PricingModifiers)
			{
				listPrice += Convert.ToSingle(oPricingModifer.Value);
			}
			// Discounts are totalled in a local first, so their sum is subtracted once from the
			// fully modified list price.
			float discount = 0;
			foreach (clsNameValueVisible oDiscount in common.Discounts)
			{
				discount += Convert.ToSingle(oDiscount.Value);
			}
			// Uses listPrice after the modifier loop, so a pricing modifier moves the discounted
			// price too. The incoming discountedPrice is overwritten, not added to.
			discountedPrice = listPrice - discount;
			// Customer modifiers accumulate onto the caller's customerListPrice and have no effect
			// on discountedPrice.
			foreach (clsNameValueVisible oCustomerPricingModifer in common.CustomerPricingModifiers)
			{
				customerListPrice += Convert.ToSingle(oCustomerPricingModifer.Value);
			}
			// Cost is a double and each modifier is parsed with double.Parse, so costs add in
			// double precision while the prices above are singles.
			foreach (clsNameValueVisible oCostModifer in common.CostModifiers)
			{
				Cost += double.Parse(oCostModifer.Value);
			}
		}
		#endregion
	}
}
