/*
 * Serializes a window group into an XML "extradata" string stored with a line item. One overload
 * handles a plain window group and one a mull window group. Both write the same sequence: optional
 * group-level values, an extrafields block, custom fields, a windowsets section and a windows
 * section, then flush the writer and return the buffered text. The mull overload reads its values
 * from the group's CommonDLL object. Before writing, it may compute stock unit hash codes on the
 * parent group and store them in CommonDLL.ExtraFields, so the serialized extra fields include
 * that hash list.
 */
using System;
using System.Text;
using System.Xml;
using System.Globalization;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRia.BusinessLogic {
  /// <summary>
  /// Business Convertor class.
  /// </summary>
  public partial class Convertor {

    #region Private Methods

    /// <summary>
    /// Generates text to store with the line extra data.
    /// </summary>
    /// <param name="oWMG"></param>
    /// <returns></returns>
    private string GenerateLineItemExtraData(AWindowGroup oWMG, bool bIsParentLine) {
      // Builds the whole document in an in-memory StringBuilder; the returned string is everything
      // written below, under the root element extradata. Most group-level values are optional and
      // are left out when absent, so a reader must treat a missing element as "not set".
      StringBuilder oWriter = new StringBuilder();
      XmlWriter oXMLWriter = XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings());
      oXMLWriter.WriteStartElement("extradata");

      // overall RO size
      IFormatProvider oFP = CultureInfo.InvariantCulture;
      // A size of zero or below counts as not entered and produces no element, so a reader sees
      // either a positive value or nothing.
      if (oWMG.ROHeight > 0) {
        oXMLWriter.WriteStartElement("roheight", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.ROHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();
      }
      if (oWMG.ROWidth > 0) {
        oXMLWriter.WriteStartElement("rowidth", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.ROWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();
      }

      // overall ro
      if (oWMG.OverallRO != null && oWMG.OverallRO.Trim().Length > 0) {
        oXMLWriter.WriteStartElement("overallro", string.Empty);
        oXMLWriter.WriteString(oWMG.OverallRO);
        oXMLWriter.WriteEndElement();
      }
      // overall unit size
      if (oWMG.OverAllUnitSize != null && oWMG.OverAllUnitSize.Length > 0) {
        oXMLWriter.WriteStartElement("overallunitsize", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.OverAllUnitSize);
        oXMLWriter.WriteEndElement();
      }
      //uvalue
      if (oWMG.UValue != null && oWMG.UValue.Length > 0) {
        oXMLWriter.WriteStartElement("uvalue", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.UValue);
        oXMLWriter.WriteEndElement();
      }
      //uvalue2
      if (oWMG.UValue2 != null && oWMG.UValue2.Length > 0) {
        oXMLWriter.WriteStartElement("uvalue2", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.UValue2);
        oXMLWriter.WriteEndElement();
      }
      //dprating
      if (oWMG.DPRating != null && oWMG.DPRating.Length > 0) {
        oXMLWriter.WriteStartElement("dprating", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.DPRating);
        oXMLWriter.WriteEndElement();
      }
      //shgc
      if (oWMG.SolarHeatGain != null && oWMG.SolarHeatGain.Length > 0) {
        oXMLWriter.WriteStartElement("solarheatgain", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.SolarHeatGain);
        oXMLWriter.WriteEndElement();
      }
      //shgc2
      if (oWMG.SolarHeatGain2 != null && oWMG.SolarHeatGain2.Length > 0) {
        oXMLWriter.WriteStartElement("solarheatgain2", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.SolarHeatGain2);
        oXMLWriter.WriteEndElement();
      }
      //vlt
      if (oWMG.VisibleLightTransmittance != null && oWMG.VisibleLightTransmittance.Length > 0) {
        oXMLWriter.WriteStartElement("visiblelighttransmittance", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.VisibleLightTransmittance);
        oXMLWriter.WriteEndElement();
      }
      //vlt2
      if (oWMG.VisibleLightTransmittance2 != null && oWMG.VisibleLightTransmittance2.Length > 0) {
        oXMLWriter.WriteStartElement("visiblelighttransmittance2", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.VisibleLightTransmittance2);
        oXMLWriter.WriteEndElement();
      }
      //airinfiltration1
      if (oWMG.AirInfiltration1 != null && oWMG.AirInfiltration1.Length > 0) {
        oXMLWriter.WriteStartElement("airinfiltration1", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.AirInfiltration1);
        oXMLWriter.WriteEndElement();
      }
      //airinfiltration2
      if (oWMG.AirInfiltration2 != null && oWMG.AirInfiltration2.Length > 0) {
        oXMLWriter.WriteStartElement("airinfiltration2", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.AirInfiltration2);
        oXMLWriter.WriteEndElement();
      }
      //longconfigdesc
      if (oWMG.LongConfigDescription != null && oWMG.LongConfigDescription.Length > 0) {
        oXMLWriter.WriteStartElement("longconfigdesc", string.Empty);
        oXMLWriter.WriteCData(oWMG.LongConfigDescription);
        oXMLWriter.WriteEndElement();
      }
      //shortconfigdesc
      if (oWMG.ShortConfigDescription != null && oWMG.ShortConfigDescription.Length > 0) {
        oXMLWriter.WriteStartElement("shortconfigdesc", string.Empty);
        oXMLWriter.WriteCData(oWMG.ShortConfigDescription);
        oXMLWriter.WriteEndElement();
      }
      //longdescription
      if (oWMG.LongDescription != null && oWMG.LongDescription.Length > 0) {
        oXMLWriter.WriteStartElement("longdescription", string.Empty);
        oXMLWriter.WriteCData(oWMG.LongDescription);
        oXMLWriter.WriteEndElement();
      }
      //warehouselocation
      if (oWMG.WarehouseLocation != null && oWMG.WarehouseLocation.Length > 0) {
        oXMLWriter.WriteStartElement("warehouselocation", string.Empty);
        oXMLWriter.WriteCData(oWMG.WarehouseLocation);
        oXMLWriter.WriteEndElement();
      }
      //finish facility
      if (oWMG.FinishFacilityIdentifier != "0" || oWMG.FinishFacilityID != Guid.Empty) {
        oXMLWriter.WriteStartElement("finishfacilityid", string.Empty);
        oXMLWriter.WriteString(oWMG.FinishFacilityID.ToString());
        oXMLWriter.WriteEndElement();
      }
      //oa brickmould width
      if (oWMG.OABrickmouldWidth > 0) {
        oXMLWriter.WriteStartElement("oabrickmouldwidth", string.Empty);
        oXMLWriter.WriteCData(oWMG.OABrickmouldWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();
      }
      //oa brickmould height
      if (oWMG.OABrickmouldHeight > 0) {
        oXMLWriter.WriteStartElement("oabrickmouldheight", string.Empty);
        oXMLWriter.WriteCData(oWMG.OABrickmouldHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();
      }
      //extra fields
      if (!bIsParentLine || !oWMG.ParadigmPlusAppConfig.SkipExtraFieldsOnParentLine) {
        oXMLWriter.WriteStartElement("extrafields", string.Empty);
        oXMLWriter.WriteCData(oWMG.ExtraFields.GetSerialization());
        oXMLWriter.WriteEndElement();
      }

      //custom fields
      oXMLWriter.WriteStartElement("customfields", string.Empty);
      oXMLWriter.WriteCData(oWMG.CustomFieldCollection.GetSerialization());
      oXMLWriter.WriteEndElement();

      // One windowset element per entry in WindowSets, in collection order; an empty collection
      // leaves an empty windowsets element that is still written.
      oXMLWriter.WriteStartElement("windowsets", string.Empty);
      foreach (AWindowset oWS in oWMG.WindowSets) {
        // These two locals are never assigned again, so every brickmould, masonry and rough
        // opening element in this loop carries "0" whatever the window set's size.
        double nRoughOpeningHeight = 0, nRoughOpeningWidth = 0;
        oXMLWriter.WriteStartElement("windowset", string.Empty);

        oXMLWriter.WriteStartElement("wsid", string.Empty);
        oXMLWriter.WriteString(oWS.WSID.ToString());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("numberwide", string.Empty);
        oXMLWriter.WriteString(oWS.NumberWide.ToString());
        oXMLWriter.WriteEndElement();

        // The standard ID is written only when one is found, while standardname below is always
        // written, so a reader can meet a status text with no ID beside it.
        Guid oStandardID = oWS.GetStandardID();
        if (oStandardID != Guid.Empty) {
          oXMLWriter.WriteStartElement("standardid", string.Empty);
          oXMLWriter.WriteString(oStandardID.ToString());
          oXMLWriter.WriteEndElement();
        }

        oXMLWriter.WriteStartElement("standardname", string.Empty);
        oXMLWriter.WriteString(oWS.WhatIsTheStandardStatus());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("tiptotiptype", string.Empty);
        oXMLWriter.WriteString(oWS.TipToTipType.ToString());
        oXMLWriter.WriteEndElement();

        // Frame sizes use the invariant culture like the group sizes; the IDs, the count and the
        // tip-to-tip type above use their default ToString.
        oXMLWriter.WriteStartElement("frameheight", string.Empty);
        oXMLWriter.WriteString(oWS.Height.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("framewidth", string.Empty);
        oXMLWriter.WriteString(oWS.Width.ToString(oFP));
        oXMLWriter.WriteEndElement();

        //rough opening is written as zero
        oXMLWriter.WriteStartElement("brickmouldheight", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("brickmouldwidth", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();

        //set masonryheight = roughopeningheight
        oXMLWriter.WriteStartElement("masonryheight", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("masonrywidth", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("roughopeningheight", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("roughopeningwidth", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteEndElement();
      }

      oXMLWriter.WriteEndElement();

      // Windows are listed in one flat windows element after all the window sets, walking each
      // set's Windows in turn, so the windows of the first set come first.
      oXMLWriter.WriteStartElement("windows", string.Empty);
      foreach (AWindowset oWS in oWMG.WindowSets) {
        foreach (AWindow oWindow in oWS.Windows) {
          oXMLWriter.WriteStartElement("window", string.Empty);

          // The identifier and product descriptor elements are written for every window;
          // seriesname is written as given, even when empty.
          oXMLWriter.WriteStartElement("id", string.Empty);
          oXMLWriter.WriteString(oWindow.ID.ToString());
          oXMLWriter.WriteEndElement();

          oXMLWriter.WriteStartElement("seqid", string.Empty);
          oXMLWriter.WriteString(oWindow.SeqID.ToString());
          oXMLWriter.WriteEndElement();

          oXMLWriter.WriteStartElement("seriesname", string.Empty);
          oXMLWriter.WriteString(oWindow.SeriesName);
          oXMLWriter.WriteEndElement();

          oXMLWriter.WriteStartElement("producttype", string.Empty);
          oXMLWriter.WriteString(oWindow.ProductType.ToString());
          oXMLWriter.WriteEndElement();

          oXMLWriter.WriteStartElement("productconfiguration", string.Empty);
          oXMLWriter.WriteString(oWindow.ProductConfiguration.ToString());
          oXMLWriter.WriteEndElement();

          oXMLWriter.WriteStartElement("shape", string.Empty);
          oXMLWriter.WriteString(oWindow.Shape.ToString());
          oXMLWriter.WriteEndElement();

          oXMLWriter.WriteStartElement("baseproducttype", string.Empty);
          oXMLWriter.WriteString(oWindow.BaseProductType.ToString());
          oXMLWriter.WriteEndElement();

          oXMLWriter.WriteStartElement("wid", string.Empty);
          oXMLWriter.WriteString(oWindow.WID.ToString());
          oXMLWriter.WriteEndElement();

          // Optional per-window strings follow the group rule: null or empty leaves the element
          // out.
          if (oWindow.ProductLine != null && oWindow.ProductLine.Length > 0) {
            oXMLWriter.WriteStartElement("productline", string.Empty);
            oXMLWriter.WriteCData(oWindow.ProductLine);
            oXMLWriter.WriteEndElement();
          }

          // The custom element exists only for custom windows and then holds "True" from
          // bool.ToString, so a reader must treat a missing element as false.
          if (oWindow.Custom) {
            oXMLWriter.WriteStartElement("custom", string.Empty);
            oXMLWriter.WriteString(oWindow.Custom.ToString());
            oXMLWriter.WriteEndElement();
          }

          if (oWindow.ProductCode != null && oWindow.ProductCode.Length > 0) {
            oXMLWriter.WriteStartElement("productcode", string.Empty);
            oXMLWriter.WriteString(oWindow.ProductCode);
            oXMLWriter.WriteEndElement();
          }

          // As for window sets, a window's standardid element appears only when GetStandardID
          // returns a non-empty value.
          Guid oStandardID = oWindow.GetStandardID();
          if (oStandardID != Guid.Empty) {
            oXMLWriter.WriteStartElement("standardid", string.Empty);
            oXMLWriter.WriteString(oStandardID.ToString());
            oXMLWriter.WriteEndElement();
          }

          oXMLWriter.WriteStartElement("assemblytype", string.Empty);
          // Convert.ToInt32 stores the assembly type as its integer value, so a reader parses a
          // number rather than a name.
          oXMLWriter.WriteString(Convert.ToInt32(oWindow.AssemblyType).ToString());
          oXMLWriter.WriteEndElement();

          //warehouselocation
          if (oWindow.WarehouseLocation != null && oWindow.WarehouseLocation.Length > 0) {
            oXMLWriter.WriteStartElement("warehouselocation", string.Empty);
            oXMLWriter.WriteCData(oWindow.WarehouseLocation);
            oXMLWriter.WriteEndElement();
          }

          //Interior frame size
          if (oWindow.InteriorFrameWidth > 0) {
            oXMLWriter.WriteStartElement("interiorframewidth", string.Empty);
            oXMLWriter.WriteCData(oWindow.InteriorFrameWidth.ToString(oFP));
            oXMLWriter.WriteEndElement();
          }
          if (oWindow.InteriorFrameHeight > 0) {
            oXMLWriter.WriteStartElement("interiorframeheight", string.Empty);
            oXMLWriter.WriteCData(oWindow.InteriorFrameHeight.ToString(oFP));
            oXMLWriter.WriteEndElement();
          }
          // customunittype is written for every window, even when CustomUnitType is null or empty.
          oXMLWriter.WriteStartElement("customunittype", string.Empty);
          oXMLWriter.WriteString(oWindow.CustomUnitType);
          oXMLWriter.WriteEndElement();

          oXMLWriter.WriteEndElement();
        }
      }
      // Closes windows; the next call closes the extradata root, leaving no element open.
      oXMLWriter.WriteEndElement();

      oXMLWriter.WriteEndElement();

      // XmlWriter buffers its output, so Flush and Close must run before the StringBuilder is
      // read; reading it earlier could return incomplete text without the closing tags.
      oXMLWriter.Flush();
      oXMLWriter.Close();
      return oWriter.ToString();
    }


    /// <summary>
    /// Generates text to store with the line extra data.
    /// </summary>
    /// <param name="oWMG"></param>
    /// <returns></returns>
    private string GenerateLineItemExtraData(AMullWindowGroup oWMG, bool bIsParentLine) {
      // Hash codes are generated only when the mull group has a parent window group whose
      // configuration turns on SaveStockUnitHashCode. With no parent, or with the flag off, the
      // extra fields are left untouched.
      if (oWMG.ParentWindowGroup != null && oWMG.ParentWindowGroup.ParadigmPlusAppConfig.SaveStockUnitHashCode) {
        // Only the first mull group in the parent's list, matched by ID, receives the hash list,
        // so a parent with several mull groups stores it once, on the first group's line.
        if (oWMG.ParentWindowGroup.aMullWindowGroups[0].ID == oWMG.ID) {
          //Calculate the SKU Hashcodes.
          StockUnitHashCodeList aSKUHashCodes = new StockUnitHashCodeList();
          // The hashes are calculated on the parent window group as a whole, not on this mull
          // group alone. Two methods always run, in this order, and FullWithFin is appended third
          // only when PKSetsStockUnitHash is set, so the list holds two or three codes.
          aSKUHashCodes.Add(oWMG.ParentWindowGroup.CalculateSKUHashCode(StockUnitHashMethods.SmallMergeWithoutFin));
          aSKUHashCodes.Add(oWMG.ParentWindowGroup.CalculateSKUHashCode(StockUnitHashMethods.SmallMergeWithFin));
          if (oWMG.ParentWindowGroup.ParadigmPlusAppConfig.PKSetsStockUnitHash) {
            aSKUHashCodes.Add(oWMG.ParentWindowGroup.CalculateSKUHashCode(StockUnitHashMethods.FullWithFin));
          }
          // Looking up the entry first keeps a single StockUnitHashCodeList entry: the first call
          // adds it, and later calls overwrite its value instead of adding a duplicate. This runs
          // before the XML is written, so the new list appears in the extrafields block below.
          clsNameValue aNameValue = oWMG.CommonDLL.ExtraFields["StockUnitHashCodeList"];
          if (aNameValue == null) {
            oWMG.CommonDLL.ExtraFields.Add(new clsNameValue("StockUnitHashCodeList", aSKUHashCodes.GetSerialization()));
          }
          else {
            aNameValue.Value = aSKUHashCodes.GetSerialization();
          }
        }
      }
      // From here the output matches the plain-group overload element for element, with values
      // read from CommonDLL, plus a SharedCustomAppData block. The windows section comes from this
      // group's Windows list, not from the window sets in CommonDLL.
      StringBuilder oWriter = new StringBuilder();
      XmlWriter oXMLWriter = XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings());
      oXMLWriter.WriteStartElement("extradata");

      // overall RO size
      IFormatProvider oFP = CultureInfo.InvariantCulture;
      // Same size rule as the plain overload: only positive values are written, formatted with the
      // invariant culture.
      if (oWMG.CommonDLL.ROHeight > 0) {
        oXMLWriter.WriteStartElement("roheight", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.ROHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();
      }
      if (oWMG.CommonDLL.ROWidth > 0) {
        oXMLWriter.WriteStartElement("rowidth", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.ROWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();
      }

      // overall ro
      if (oWMG.CommonDLL.OverallRO != null && oWMG.CommonDLL.OverallRO.Trim().Length > 0) {
        oXMLWriter.WriteStartElement("overallro", string.Empty);
        oXMLWriter.WriteString(oWMG.CommonDLL.OverallRO);
        oXMLWriter.WriteEndElement();
      }
      // overall unit size
      if (oWMG.CommonDLL.OverAllUnitSize != null && oWMG.CommonDLL.OverAllUnitSize.Length > 0) {
        oXMLWriter.WriteStartElement("overallunitsize", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.OverAllUnitSize);
        oXMLWriter.WriteEndElement();
      }
      //uvalue
      if (oWMG.CommonDLL.UValue != null && oWMG.CommonDLL.UValue.Length > 0) {
        oXMLWriter.WriteStartElement("uvalue", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.UValue);
        oXMLWriter.WriteEndElement();
      }
      //uvalue2
      if (oWMG.CommonDLL.UValue2 != null && oWMG.CommonDLL.UValue2.Length > 0) {
        oXMLWriter.WriteStartElement("uvalue2", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.UValue2);
        oXMLWriter.WriteEndElement();
      }
      //dprating
      if (oWMG.CommonDLL.DPRating != null && oWMG.CommonDLL.DPRating.Length > 0) {
        oXMLWriter.WriteStartElement("dprating", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.DPRating);
        oXMLWriter.WriteEndElement();
      }
      //shgc
      if (oWMG.CommonDLL.SolarHeatGain != null && oWMG.CommonDLL.SolarHeatGain.Length > 0) {
        oXMLWriter.WriteStartElement("solarheatgain", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.SolarHeatGain);
        oXMLWriter.WriteEndElement();
      }
      //shgc2
      if (oWMG.CommonDLL.SolarHeatGain2 != null && oWMG.CommonDLL.SolarHeatGain2.Length > 0) {
        oXMLWriter.WriteStartElement("solarheatgain2", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.SolarHeatGain2);
        oXMLWriter.WriteEndElement();
      }
      //vlt
      if (oWMG.CommonDLL.VisibleLightTransmittance != null && oWMG.CommonDLL.VisibleLightTransmittance.Length > 0) {
        oXMLWriter.WriteStartElement("visiblelighttransmittance", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.VisibleLightTransmittance);
        oXMLWriter.WriteEndElement();
      }
      //vlt2
      if (oWMG.CommonDLL.VisibleLightTransmittance2 != null && oWMG.CommonDLL.VisibleLightTransmittance2.Length > 0) {
        oXMLWriter.WriteStartElement("visiblelighttransmittance2", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.VisibleLightTransmittance2);
        oXMLWriter.WriteEndElement();
      }
      //airinfiltration1
      if (oWMG.CommonDLL.AirInfiltration1 != null && oWMG.CommonDLL.AirInfiltration1.Length > 0) {
        oXMLWriter.WriteStartElement("airinfiltration1", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.AirInfiltration1);
        oXMLWriter.WriteEndElement();
      }
      //airinfiltration2
      if (oWMG.CommonDLL.AirInfiltration2 != null && oWMG.CommonDLL.AirInfiltration2.Length > 0) {
        oXMLWriter.WriteStartElement("airinfiltration2", string.Empty);
        oXMLWriter.WriteAttributeString("Value", oWMG.CommonDLL.AirInfiltration2);
        oXMLWriter.WriteEndElement();
      }
      //longconfigdesc
      if (oWMG.CommonDLL.LongConfigDescription != null && oWMG.CommonDLL.LongConfigDescription.Length > 0) {
        oXMLWriter.WriteStartElement("longconfigdesc", string.Empty);
        oXMLWriter.WriteCData(oWMG.CommonDLL.LongConfigDescription);
        oXMLWriter.WriteEndElement();
      }
      //shortconfigdesc
      if (oWMG.CommonDLL.ShortConfigDescription != null && oWMG.CommonDLL.ShortConfigDescription.Length > 0) {
        oXMLWriter.WriteStartElement("shortconfigdesc", string.Empty);
        oXMLWriter.WriteCData(oWMG.CommonDLL.ShortConfigDescription);
        oXMLWriter.WriteEndElement();
      }
      //longdescription
      if (oWMG.CommonDLL.LongDescription != null && oWMG.CommonDLL.LongDescription.Length > 0) {
        oXMLWriter.WriteStartElement("longdescription", string.Empty);
        oXMLWriter.WriteCData(oWMG.CommonDLL.LongDescription);
        oXMLWriter.WriteEndElement();
      }
      //warehouselocation
      if (oWMG.CommonDLL.WarehouseLocation != null && oWMG.CommonDLL.WarehouseLocation.Length > 0) {
        oXMLWriter.WriteStartElement("warehouselocation", string.Empty);
        oXMLWriter.WriteCData(oWMG.CommonDLL.WarehouseLocation);
        oXMLWriter.WriteEndElement();
      }
      //finish facility
      if (oWMG.CommonDLL.FinishFacilityIdentifier != "0" || oWMG.CommonDLL.FinishFacilityID != Guid.Empty) {
        oXMLWriter.WriteStartElement("finishfacilityid", string.Empty);
        oXMLWriter.WriteString(oWMG.CommonDLL.FinishFacilityID.ToString());
        oXMLWriter.WriteEndElement();
      }
      //oa brickmould width
      if (oWMG.CommonDLL.OABrickmouldWidth > 0) {
        oXMLWriter.WriteStartElement("oabrickmouldwidth", string.Empty);
        oXMLWriter.WriteCData(oWMG.CommonDLL.OABrickmouldWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();
      }
      //oa brickmould height
      if (oWMG.CommonDLL.OABrickmouldHeight > 0) {
        oXMLWriter.WriteStartElement("oabrickmouldheight", string.Empty);
        oXMLWriter.WriteCData(oWMG.CommonDLL.OABrickmouldHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();
      }

      //extra fields
      if (!bIsParentLine || !((IAppDataAccess)oWMG.DataAccess).ParadigmPlusAppConfig.SkipExtraFieldsOnParentLine) {
        oXMLWriter.WriteStartElement("extrafields", string.Empty);
        oXMLWriter.WriteCData(oWMG.CommonDLL.ExtraFields.GetSerialization());
        oXMLWriter.WriteEndElement();
      }

      // SharedCustomAppData is written only when it has entries, and its element name is mixed
      // case; XML names are case-sensitive, so a reader must match "SharedCustomAppData" exactly.
      if (oWMG.CommonDLL.SharedCustomAppData.Count != 0) { 
        oXMLWriter.WriteStartElement("SharedCustomAppData", string.Empty);
        oXMLWriter.WriteCData(oWMG.CommonDLL.SharedCustomAppData.GetSerialization());
        oXMLWriter.WriteEndElement();
      } 
      //custom fields
      oXMLWriter.WriteStartElement("customfields", string.Empty);
      oXMLWriter.WriteCData(oWMG.CommonDLL.CustomFieldCollection.GetSerialization());
      oXMLWriter.WriteEndElement();

      // Window sets come from CommonDLL.WindowSets and use the same layout as in the plain
      // overload.
      oXMLWriter.WriteStartElement("windowsets", string.Empty);
      foreach (AWindowset oWS in oWMG.CommonDLL.WindowSets) {
        // Never reassigned, so all six brickmould, masonry and rough opening elements in this loop
        // read "0".
        double nRoughOpeningHeight = 0, nRoughOpeningWidth = 0;
        oXMLWriter.WriteStartElement("windowset", string.Empty);

        oXMLWriter.WriteStartElement("wsid", string.Empty);
        oXMLWriter.WriteString(oWS.WSID.ToString());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("numberwide", string.Empty);
        oXMLWriter.WriteString(oWS.NumberWide.ToString());
        oXMLWriter.WriteEndElement();

        // The window set's standardid is written only when non-empty, while standardname is always
        // written.
        Guid oStandardID = oWS.GetStandardID();
        if (oStandardID != Guid.Empty) {
          oXMLWriter.WriteStartElement("standardid", string.Empty);
          oXMLWriter.WriteString(oStandardID.ToString());
          oXMLWriter.WriteEndElement();
        }

        oXMLWriter.WriteStartElement("standardname", string.Empty);
        oXMLWriter.WriteString(oWS.WhatIsTheStandardStatus());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("tiptotiptype", string.Empty);
        oXMLWriter.WriteString(oWS.TipToTipType.ToString());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("frameheight", string.Empty);
        oXMLWriter.WriteString(oWS.Height.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("framewidth", string.Empty);
        oXMLWriter.WriteString(oWS.Width.ToString(oFP));
        oXMLWriter.WriteEndElement();

        //rough opening is written as zero
        oXMLWriter.WriteStartElement("brickmouldheight", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("brickmouldwidth", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();

        //set masonryheight = roughopeningheight
        oXMLWriter.WriteStartElement("masonryheight", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("masonrywidth", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("roughopeningheight", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningHeight.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("roughopeningwidth", string.Empty);
        oXMLWriter.WriteString(nRoughOpeningWidth.ToString(oFP));
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteEndElement();
      }

      oXMLWriter.WriteEndElement();

      oXMLWriter.WriteStartElement("windows", string.Empty);
      // Unlike the plain overload, windows come from the mull group's own Windows list rather than
      // from each window set, so the windowsets and windows sections are filled from different
      // collections.
      foreach (AWindow oWindow in oWMG.Windows) {
        oXMLWriter.WriteStartElement("window", string.Empty);

        oXMLWriter.WriteStartElement("id", string.Empty);
        oXMLWriter.WriteString(oWindow.ID.ToString());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("seqid", string.Empty);
        oXMLWriter.WriteString(oWindow.SeqID.ToString());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("seriesname", string.Empty);
        oXMLWriter.WriteString(oWindow.SeriesName);
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("producttype", string.Empty);
        oXMLWriter.WriteString(oWindow.ProductType.ToString());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("productconfiguration", string.Empty);
        oXMLWriter.WriteString(oWindow.ProductConfiguration.ToString());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("shape", string.Empty);
        oXMLWriter.WriteString(oWindow.Shape.ToString());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("baseproducttype", string.Empty);
        oXMLWriter.WriteString(oWindow.BaseProductType.ToString());
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteStartElement("wid", string.Empty);
        oXMLWriter.WriteString(oWindow.WID.ToString());
        oXMLWriter.WriteEndElement();

        // Optional strings are left out when null or empty; the productline text is stored in
        // CDATA.
        if (oWindow.ProductLine != null && oWindow.ProductLine.Length > 0) {
          oXMLWriter.WriteStartElement("productline", string.Empty);
          oXMLWriter.WriteCData(oWindow.ProductLine);
          oXMLWriter.WriteEndElement();
        }

        // Present only for custom windows, holding "True"; a missing element means false.
        if (oWindow.Custom) {
          oXMLWriter.WriteStartElement("custom", string.Empty);
          oXMLWriter.WriteString(oWindow.Custom.ToString());
          oXMLWriter.WriteEndElement();
        }

        if (oWindow.ProductCode != null && oWindow.ProductCode.Length > 0) {
          oXMLWriter.WriteStartElement("productcode", string.Empty);
          oXMLWriter.WriteString(oWindow.ProductCode);
          oXMLWriter.WriteEndElement();
        }

        Guid oStandardID = oWindow.GetStandardID();
        if (oStandardID != Guid.Empty) {
          oXMLWriter.WriteStartElement("standardid", string.Empty);
          oXMLWriter.WriteString(oStandardID.ToString());
          oXMLWriter.WriteEndElement();
        }

        oXMLWriter.WriteStartElement("assemblytype", string.Empty);
        // The assembly type is stored as its integer value, as in the plain overload.
        oXMLWriter.WriteString(Convert.ToInt32(oWindow.AssemblyType).ToString());
        oXMLWriter.WriteEndElement();

        //warehouselocation
        if (oWindow.WarehouseLocation != null && oWindow.WarehouseLocation.Length > 0) {
          oXMLWriter.WriteStartElement("warehouselocation", string.Empty);
          oXMLWriter.WriteCData(oWindow.WarehouseLocation);
          oXMLWriter.WriteEndElement();
        }
        //Interior frame size
        if (oWindow.InteriorFrameWidth > 0) {
          oXMLWriter.WriteStartElement("interiorframewidth", string.Empty);
          oXMLWriter.WriteCData(oWindow.InteriorFrameWidth.ToString(oFP));
          oXMLWriter.WriteEndElement();
        }
        if (oWindow.InteriorFrameHeight > 0) {
          oXMLWriter.WriteStartElement("interiorframeheight", string.Empty);
          oXMLWriter.WriteCData(oWindow.InteriorFrameHeight.ToString(oFP));
          oXMLWriter.WriteEndElement();
        }
        // Written for every window, even when CustomUnitType is null or empty.
        oXMLWriter.WriteStartElement("customunittype", string.Empty);
        oXMLWriter.WriteString(oWindow.CustomUnitType);
        oXMLWriter.WriteEndElement();

        oXMLWriter.WriteEndElement();
      }
      oXMLWriter.WriteEndElement();

      // Closes the extradata root after the windows element.
      oXMLWriter.WriteEndElement();

      // The writer must be flushed and closed before the StringBuilder is read, or the returned
      // text can be incomplete.
      oXMLWriter.Flush();
      oXMLWriter.Close();
      return oWriter.ToString();
    }

    #endregion
  }
}
