using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.Data
{
    /// <summary>
    /// A class that represents one consolidated record of information from an NFRC Conform/Ici.Xml file
    /// </summary>
    class NFRCQuestionSet : IEquatable<NFRCQuestionSet>
    {
        private int m_iHashCode;

        #region Properties.

        public string CPDNumber { get; private set; }
        public string CPDProductLine { get; private set; }
        public string CPDManufacturerIdentifier { get; private set; }
        public string CPDManufacturerIdentifierID { get; private set; }
        public string CPDIACode { get; private set; }
        public string CPDIACodeID { get; private set; }
        public string CPDProductLineNumber { get; private set; }
        public string CPDProductNumber { get; private set; }
        public string CPDProductIndex { get; private set; }
        public string GRPID { get; private set; }
        public string ManufacturerProductCode { get; private set; }
        public int Pane1 { get; private set; }
        public int Pane2 { get; private set; }
        public int Pane3 { get; private set; }
        public int Pane4 { get; private set; }
        public int Pane5 { get; private set; }
        public int Pane6 { get; private set; }
        public int Pane7 { get; private set; }
        public int Pane8 { get; private set; }
        public decimal PaneThickness1 { get; private set; }
        public decimal PaneThickness2 { get; private set; }
        public decimal PaneThickness3 { get; private set; }
        public decimal PaneThickness4 { get; private set; }
        public decimal PaneThickness5 { get; private set; }
        public decimal PaneThickness6 { get; private set; }
        public decimal PaneThickness7 { get; private set; }
        public decimal PaneThickness8 { get; private set; }
        public decimal GapWidth1 { get; private set; }
        public decimal GapWidth2 { get; private set; }
        public decimal GapWidth3 { get; private set; }
        public decimal GapWidth4 { get; private set; }
        public decimal GapWidth5 { get; private set; }
        public decimal GapWidth6 { get; private set; }
        public decimal GapWidth7 { get; private set; }
        public string GapFill1 { get; private set; }
        public string GapFill1ID { get; private set; }
        public string GapFill2 { get; private set; }
        public string GapFill2ID { get; private set; }
        public string GapFill3 { get; private set; }
        public string GapFill3ID { get; private set; }
        public string GapFill4 { get; private set; }
        public string GapFill4ID { get; private set; }
        public string GapFill5 { get; private set; }
        public string GapFill5ID { get; private set; }
        public string GapFill6 { get; private set; }
        public string GapFill6ID { get; private set; }
        public string GapFill7 { get; private set; }
        public string GapFill7ID { get; private set; }
        public string GapFillPct1 { get; private set; }
        public string GapFillPct1ID { get; private set; }
        public string GapFillPct2 { get; private set; }
        public string GapFillPct2ID { get; private set; }
        public string GapFillPct3 { get; private set; }
        public string GapFillPct3ID { get; private set; }
        public string GapFillPct4 { get; private set; }
        public string GapFillPct4ID { get; private set; }
        public string GapFillPct5 { get; private set; }
        public string GapFillPct5ID { get; private set; }
        public string GapFillPct6 { get; private set; }
        public string GapFillPct6ID { get; private set; }
        public string GapFillPct7 { get; private set; }
        public string GapFillPct7ID { get; private set; }
        public decimal EmissivitySurface1 { get; private set; }
        public decimal EmissivitySurface2 { get; private set; }
        public decimal EmissivitySurface3 { get; private set; }
        public decimal EmissivitySurface4 { get; private set; }
        public decimal EmissivitySurface5 { get; private set; }
        public decimal EmissivitySurface6 { get; private set; }
        public decimal EmissivitySurface7 { get; private set; }
        public decimal EmissivitySurface8 { get; private set; }
        public decimal EmissivitySurface9 { get; private set; }
        public decimal EmissivitySurface10 { get; private set; }
        public decimal EmissivitySurface11 { get; private set; }
        public decimal EmissivitySurface12 { get; private set; }
        public decimal EmissivitySurface13 { get; private set; }
        public decimal EmissivitySurface14 { get; private set; }
        public decimal EmissivitySurface15 { get; private set; }
        public decimal EmissivitySurface16 { get; private set; }
        public string TintCode { get; private set; }
        public string TintCodeID { get; private set; }
        public string SpacerCode { get; private set; }
        public string SpacerCodeID { get; private set; }
        public string GridCode { get; private set; }
        public string GridCodeID { get; private set; }
        public decimal GridSize { get; private set; }
        public decimal FrameEmissivity { get; private set; }
        public decimal FrameAbsorptance { get; private set; }
        public string FrameCode { get; private set; }
        public string FrameCodeID { get; private set; }
        public string SashCode { get; private set; }
        public string SashCodeID { get; private set; }
        public string DoorDescription { get; private set; }
        public string DoorDescriptionID { get; private set; }
        public string DoorCoreFill { get; private set; }
        public string DoorCoreFillID { get; private set; }
        public string DoorSubstructure { get; private set; }
        public string DoorSubstructureID { get; private set; }
        public string DoorSkinMaterial { get; private set; }
        public string DoorSkinMaterialID { get; private set; }
        public string DoorPanelMaterial { get; private set; }
        public string DoorPanelMaterialID { get; private set; }
        public string ExtraCode1 { get; private set; }
        public string ExtraCode1ID { get; private set; }
        public string ExtraCode2 { get; private set; }
        public string ExtraCode2ID { get; private set; }
        public string ExtraCode3 { get; private set; }
        public string ExtraCode3ID { get; private set; }
        public string ExtraCode4 { get; private set; }
        public string ExtraCode4ID { get; private set; }
        public string ExtraCode5 { get; private set; }
        public string ExtraCode5ID { get; private set; }
        public string ExtraCode6 { get; private set; }
        public string ExtraCode6ID { get; private set; }
        public string ExtraCode7 { get; private set; }
        public string ExtraCode7ID { get; private set; }
        public string ExtraCode8 { get; private set; }
        public string ExtraCode8ID { get; private set; }
        public string ExtraCode9 { get; private set; }
        public string ExtraCode9ID { get; private set; }
        public string ExtraCode10 { get; private set; }
        public string ExtraCode10ID { get; private set; }
        public string ExtraCode11 { get; private set; }
        public string ExtraCode11ID { get; private set; }
        public string ExtraCode12 { get; private set; }
        public string ExtraCode12ID { get; private set; }

        #endregion

        #region Constructor and its related utility methods

        /// <summary>
        /// Each key in the mapping fills at most one property. A Dictionary cannot hold the same
        /// key twice, so no property is assigned twice. Keys with no case below are ignored. Every
        /// property has a private setter and is only set here, so the record cannot change once
        /// built, and the cached hash code stays valid.
        /// </summary>
        public NFRCQuestionSet(Dictionary<NFRCFields, NFRCFieldInfo> dFieldMappings)
        {
            //In this construcor we process each KVP and use it to populate the class's data fields...

            //First loop through the KVP's
            foreach (KeyValuePair<NFRCFields, NFRCFieldInfo> KeyPair in dFieldMappings)
            {
                NFRCFields theKey = KeyPair.Key;
                NFRCFieldInfo iInfo = KeyPair.Value;

                string id = iInfo.ID;
                string value = iInfo.Value;
                // A null or empty string counts as absent. For the "ib" fields, this decides
                // whether the ID or the plain value is kept.
                bool hasID = !String.IsNullOrEmpty(id);
                bool hasValue = !String.IsNullOrEmpty(value);

                // The enum prefix shows how each value is read. "s" and "sb" fields and GRPID are
                // stored as given. "i" Pane fields are parsed as integers. "d" fields are parsed
                // as decimals. "ib" fields keep either an ID or a value.
                switch (theKey)
                {
                    case NFRCFields.sCPDNumber:
                        CPDNumber = value;
                        break;
                    case NFRCFields.sCPDProductLine:
                        CPDProductLine = value;
                        break;
                    // For "ib" fields the ID wins. When both are present, only the ...ID property
                    // is set and the plain property stays null. When neither is present, both stay
                    // null.
                    case NFRCFields.ibCPDManufacturerIdentifier:
                        if (hasID)
                            CPDManufacturerIdentifierID = id;
                        else if (hasValue)
                            CPDManufacturerIdentifier = value;
                        break;
                    case NFRCFields.ibCPDIACode:
                        if (hasID)
                            CPDIACodeID = id;
                        else if (hasValue)
                            CPDIACode = value;
                        break;
                    case NFRCFields.sbCPDProductLineNumber:
                        CPDProductLineNumber = value;
                        break;
                    case NFRCFields.sbCPDProductNumber:
                        CPDProductNumber = value;
                        break;
                    case NFRCFields.sbCPDProductIndex:
                        CPDProductIndex = value;
                        break;
                    case NFRCFields.iGRPID:
                        GRPID = value;
                        break;
                    case NFRCFields.sManufacturerProductCode:
                        ManufacturerProductCode = value;
                        break;
                    // Convert.ToInt32 turns a null value into 0 but throws FormatException on an
                    // empty or non-numeric string. A blank pane entry therefore stops construction
                    // of the whole record.
                    case NFRCFields.iPane1:
                        Pane1 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.iPane2:
                        Pane2 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.iPane3:
                        Pane3 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.iPane4:
                        Pane4 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.iPane5:
                        Pane5 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.iPane6:
                        Pane6 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.iPane7:
                        Pane7 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.iPane8:
                        Pane8 = Convert.ToInt32(value);
                        break;
                    // Parsing with the invariant culture means "3.175" reads the same on every
                    // machine. A comma decimal such as "3,175" throws here instead of being read
                    // under the local culture. A null value becomes 0m, and an empty string
                    // throws.
                    case NFRCFields.dPaneThickness1:
                        PaneThickness1 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dPaneThickness2:
                        PaneThickness2 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dPaneThickness3:
                        PaneThickness3 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dPaneThickness4:
                        PaneThickness4 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dPaneThickness5:
                        PaneThickness5 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dPaneThickness6:
                        PaneThickness6 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dPaneThickness7:
                        PaneThickness7 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dPaneThickness8:
                        PaneThickness8 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dGapWidth1:
                        GapWidth1 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dGapWidth2:
                        GapWidth2 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dGapWidth3:
                        GapWidth3 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dGapWidth4:
                        GapWidth4 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dGapWidth5:
                        GapWidth5 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dGapWidth6:
                        GapWidth6 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dGapWidth7:
                        GapWidth7 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    // Unlike the other "ib" fields, the ID and the value both land in GapFill1,
                    // with the ID taking priority. So an ID "12" and a value "12" give the same
                    // stored result. The same holds for the other gap fills and the gap fill
                    // percentages below.
                    case NFRCFields.ibGapFill1:
                        if (hasID)
                            GapFill1 = id;
                        else if (hasValue)
                            GapFill1 = value;
                        break;
                    case NFRCFields.ibGapFill2:
                        if (hasID)
                            GapFill2 = id;
                        else if (hasValue)
                            GapFill2 = value;
                        break;
                    case NFRCFields.ibGapFill3:
                        if (hasID)
                            GapFill3 = id;
                        else if (hasValue)
                            GapFill3 = value;
                        break;
                    case NFRCFields.ibGapFill4:
                        if (hasID)
                            GapFill4 = id;
                        else if (hasValue)
                            GapFill4 = value;
                        break;
                    case NFRCFields.ibGapFill5:
                        if (hasID)
                            GapFill5 = id;
                        else if (hasValue)
                            GapFill5 = value;
                        break;
                    case NFRCFields.ibGapFill6:
                        if (hasID)
                            GapFill6 = id;
                        else if (hasValue)
                            GapFill6 = value;
                        break;
                    case NFRCFields.ibGapFill7:
                        if (hasID)
                            GapFill7 = id;
                        else if (hasValue)
                            GapFill7 = value;
                        break;
                    case NFRCFields.ibGapFillPct1:
                        if (hasID)
                            GapFillPct1 = id;
                        else if (hasValue)
                            GapFillPct1 = value;
                        break;
                    case NFRCFields.ibGapFillPct2:
                        if (hasID)
                            GapFillPct2 = id;
                        else if (hasValue)
                            GapFillPct2 = value;
                        break;
                    case NFRCFields.ibGapFillPct3:
                        if (hasID)
                            GapFillPct3 = id;
                        else if (hasValue)
                            GapFillPct3 = value;
                        break;
                    case NFRCFields.ibGapFillPct4:
                        if (hasID)
                            GapFillPct4 = id;
                        else if (hasValue)
                            GapFillPct4 = value;
                        break;
                    case NFRCFields.ibGapFillPct5:
                        if (hasID)
                            GapFillPct5 = id;
                        else if (hasValue)
                            GapFillPct5 = value;
                        break;
                    case NFRCFields.ibGapFillPct6:
                        if (hasID)
                            GapFillPct6 = id;
                        else if (hasValue)
                            GapFillPct6 = value;
                        break;
                    case NFRCFields.ibGapFillPct7:
                        if (hasID)
                            GapFillPct7 = id;
                        else if (hasValue)
                            GapFillPct7 = value;
                        break;
                    // Emissivity is kept as decimal, so a value such as "0.84" is held exactly. A
                    // double would introduce binary rounding that could change equality results.
                    case NFRCFields.dEmissivitySurface1:
                        EmissivitySurface1 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface2:
                        EmissivitySurface2 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface3:
                        EmissivitySurface3 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface4:
                        EmissivitySurface4 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface5:
                        EmissivitySurface5 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface6:
                        EmissivitySurface6 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface7:
                        EmissivitySurface7 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface8:
                        EmissivitySurface8 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface9:
                        EmissivitySurface9 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface10:
                        EmissivitySurface10 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface11:
                        EmissivitySurface11 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface12:
                        EmissivitySurface12 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface13:
                        EmissivitySurface13 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface14:
                        EmissivitySurface14 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface15:
                        EmissivitySurface15 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dEmissivitySurface16:
                        EmissivitySurface16 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.ibTintCode:
                        if (hasID)
                            TintCodeID = id;
                        else if (hasValue)
                            TintCode = value;
                        break;
                    case NFRCFields.ibSpacerCode:
                        if (hasID)
                            SpacerCodeID = id;
                        else if (hasValue)
                            SpacerCode = value;
                        break;
                    case NFRCFields.ibGridCode:
                        if (hasID)
                            GridCodeID = id;
                        else if (hasValue)
                            GridCode = value;
                        break;
                    // GridSize and the two frame values below follow the same parsing rules as the
                    // pane thicknesses: invariant culture, null becomes 0m, and an empty string
                    // throws.
                    case NFRCFields.dGridSize:
                        GridSize = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dFrameEmissivity:
                        FrameEmissivity = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.dFrameAbsorptance:
                        FrameAbsorptance = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.ibFrameCode:
                        if (hasID)
                            FrameCodeID = id;
                        else if (hasValue)
                            FrameCode = value;
                        break;
                    case NFRCFields.ibSashCode:
                        if (hasID)
                            SashCodeID = id;
                        else if (hasValue)
                            SashCode = value;
                        break;
                    case NFRCFields.ibDoorDescription:
                        if (hasID)
                            DoorDescriptionID = id;
                        else if (hasValue)
                            DoorDescription = value;
                        break;
                    case NFRCFields.ibDoorCoreFill:
                        if (hasID)
                            DoorCoreFillID = id;
                        else if (hasValue)
                            DoorCoreFill = value;
                        break;
                    case NFRCFields.ibDoorSubstructure:
                        if (hasID)
                            DoorSubstructureID = id;
                        else if (hasValue)
                            DoorSubstructure = value;
                        break;
                    case NFRCFields.ibDoorSkinMaterial:
                        if (hasID)
                            DoorSkinMaterialID = id;
                        else if (hasValue)
                            DoorSkinMaterial = value;
                        break;
                    case NFRCFields.ibDoorPanelMaterial:
                        if (hasID)
                            DoorPanelMaterialID = id;
                        else if (hasValue)
                            DoorPanelMaterial = value;
                        break;
                    case NFRCFields.ibExtraCode1:
                        if (hasID)
                            ExtraCode1ID = id;
                        else if (hasValue)
                            ExtraCode1 = value;
                        break;
                    case NFRCFields.ibExtraCode2:
                        if (hasID)
                            ExtraCode2ID = id;
                        else if (hasValue)
                            ExtraCode2 = value;
                        break;
                    case NFRCFields.ibExtraCode3:
                        if (hasID)
                            ExtraCode3ID = id;
                        else if (hasValue)
                            ExtraCode3 = value;
                        break;
                    case NFRCFields.ibExtraCode4:
                        if (hasID)
                            ExtraCode4ID = id;
                        else if (hasValue)
                            ExtraCode4 = value;
                        break;
                    case NFRCFields.ibExtraCode5:
                        if (hasID)
                            ExtraCode5ID = id;
                        else if (hasValue)
                            ExtraCode5 = value;
                        break;
                    case NFRCFields.ibExtraCode6:
                        if (hasID)
                            ExtraCode6ID = id;
                        else if (hasValue)
                            ExtraCode6 = value;
                        break;
                    case NFRCFields.ibExtraCode7:
                        if (hasID)
                            ExtraCode7ID = id;
                        else if (hasValue)
                            ExtraCode7 = value;
                        break;
                    case NFRCFields.ibExtraCode8:
                        if (hasID)
                            ExtraCode8ID = id;
                        else if (hasValue)
                            ExtraCode8 = value;
                        break;
                    case NFRCFields.ibExtraCode9:
                        if (hasID)
                            ExtraCode9ID = id;
                        else if (hasValue)
                            ExtraCode9 = value;
                        break;
                    case NFRCFields.ibExtraCode10:
                        if (hasID)
                            ExtraCode10ID = id;
                        else if (hasValue)
                            ExtraCode10 = value;
                        break;
                    case NFRCFields.ibExtraCode11:
                        if (hasID)
                            ExtraCode11ID = id;
                        else if (hasValue)
                            ExtraCode11 = value;
                        break;
                    case NFRCFields.ibExtraCode12:
                        if (hasID)
                            ExtraCode12ID = id;
                        else if (hasValue)
                            ExtraCode12 = value;
                        break;
                    // Fields not listed above, if any, are skipped silently instead of raising an
                    // error.
                    default:
                        break;
                }
            }
        }

        #endregion

        public override string ToString()
        {
            return "";
        }

        #region Equality, HashCode, and other needed interface methods

        /// <summary>
        /// This version will process properties and their values into a hashcode for comparison
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            // The hash is computed once and cached, which works because the properties cannot
            // change after construction. If the computed hash happens to be 0, it is recomputed on
            // every call, giving the same result each time.
            if (m_iHashCode == 0)
            {
                string sValues = "";
                // GetProperties returns only public properties, so m_iHashCode, being a private
                // field, never feeds into its own hash.
                var properties = this.GetType().GetProperties();
                foreach (var property in properties)
                {
                    // Null properties convert to an empty string. Numbers use the current
                    // culture's formatting, and the result only has to stay consistent within one
                    // process.
                    sValues += Convert.ToString(property.GetValue(this, null));
                }
                // String.GetHashCode is only stable within one process on .NET Framework. The
                // cached value must not be saved or compared across runs.
                m_iHashCode = sValues.GetHashCode();
            }

            return m_iHashCode;
        }

        // Equality method so that more than one NFRCQuestionSet can be added to a collection.
        public override bool Equals(object obj)
        {
            // An exact type check is used here, so only objects of this class take the
            // property-by-property comparison. Any other object falls back to reference equality.
            if ((obj.GetType() == typeof(NFRCQuestionSet)))
                return this.Equals((NFRCQuestionSet)obj);
            else
                return base.Equals(obj);
        }

        /// <summary>
        /// Have to implement the IEquatable interface method to ensure type safety...
        /// We just use reflection to check all of the property values against each other to determine equality
        /// </summary>
        /// <param name="OtherNFRC">This is another instance of this class that we want to compare to</param>
        /// <returns></returns>
        public bool Equals(NFRCQuestionSet OtherNFRC)
        {
            // Equality covers the same public properties that feed the hash. Two sets built from
            // equal mappings therefore compare equal and can be de-duplicated in a HashSet or
            // Dictionary.
            var properties = this.GetType().GetProperties();
            foreach (var property in properties)
            {
                object MyValue = property.GetValue(this, null);
                object OtherValue = property.GetValue(OtherNFRC, null);
                // GetValue boxes ints and decimals, so this check compares references. It is only
                // a quick path: when both are null or the same string instance, the pair counts as
                // equal without calling Equals.
                if (MyValue != OtherValue)
                {
                    // This falls back to value equality. Two nulls never reach here, and a null on
                    // only one side returns false. Decimal Equals compares numeric value, so 1.0m
                    // and 1.00m are equal.
                    if (!(MyValue != null && MyValue.Equals(OtherValue)))
                        return false;
                }
            }
            return true;
        }

        #endregion
    }
}
