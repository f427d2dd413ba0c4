/*
 * Builds one record from a dictionary that maps field keys to info objects carrying an ID and a
 * value, and gives that record value-based equality. The constructor walks every pair and routes
 * it by key. Plain text fields are copied, pane entries become ints, and measurements and
 * emissivities become invariant-culture decimals. Coded fields keep either an ID or a value. Every
 * property setter is private and only the constructor assigns them, so a record does not change
 * after it is built. Equals and GetHashCode both read the public properties through reflection, so
 * records built from matching input compare equal and hash alike, which lets them sit in
 * hash-based collections.
 */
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
        /// <summary>
        /// Cached hash, computed on the first GetHashCode call, with zero meaning not yet computed.
        /// The cache stays valid because the properties only change inside the constructor, before
        /// any caller can ask for a hash. If the computed hash is itself zero, later calls compute
        /// it again and get the same zero.
        /// </summary>
        private int m_iHashCode;

        #region Properties.

        /// <summary>
        /// Copied straight from the info's Value with no check. A missing key leaves null, and a
        /// present key with empty text stores the empty string. The other CPD text fields, GRPID
        /// and ManufacturerProductCode follow the same rule.
        /// </summary>
        public string CPDNumber { get; private set; }
        public string CPDProductLine { get; private set; }
        public string CPDManufacturerIdentifier { get; private set; }
        /// <summary>
        /// Paired with CPDManufacturerIdentifier. The constructor sets at most one of the two: the
        /// ID when one is present, otherwise the value. A reader who finds one of them null should
        /// look at the other before treating the field as absent.
        /// </summary>
        public string CPDManufacturerIdentifierID { get; private set; }
        public string CPDIACode { get; private set; }
        public string CPDIACodeID { get; private set; }
        public string CPDProductLineNumber { get; private set; }
        public string CPDProductNumber { get; private set; }
        public string CPDProductIndex { get; private set; }
        public string GRPID { get; private set; }
        public string ManufacturerProductCode { get; private set; }
        /// <summary>
        /// Pane entries one to eight. Each defaults to 0 when its key is absent from the mapping;
        /// otherwise the constructor turns its text into an int with Convert.ToInt32.
        /// </summary>
        public int Pane1 { get; private set; }
        public int Pane2 { get; private set; }
        public int Pane3 { get; private set; }
        public int Pane4 { get; private set; }
        public int Pane5 { get; private set; }
        public int Pane6 { get; private set; }
        public int Pane7 { get; private set; }
        public int Pane8 { get; private set; }
        /// <summary>
        /// Decimal thicknesses read from text with the invariant culture. A key left out of the
        /// mapping leaves 0m.
        /// </summary>
        public decimal PaneThickness1 { get; private set; }
        public decimal PaneThickness2 { get; private set; }
        public decimal PaneThickness3 { get; private set; }
        public decimal PaneThickness4 { get; private set; }
        public decimal PaneThickness5 { get; private set; }
        public decimal PaneThickness6 { get; private set; }
        public decimal PaneThickness7 { get; private set; }
        public decimal PaneThickness8 { get; private set; }
        /// <summary>
        /// Seven gap widths alongside eight panes, parsed exactly like the thicknesses. Absent keys
        /// leave 0m.
        /// </summary>
        public decimal GapWidth1 { get; private set; }
        public decimal GapWidth2 { get; private set; }
        public decimal GapWidth3 { get; private set; }
        public decimal GapWidth4 { get; private set; }
        public decimal GapWidth5 { get; private set; }
        public decimal GapWidth6 { get; private set; }
        public decimal GapWidth7 { get; private set; }
        /// <summary>
        /// Gap fills and gap fill percentages stay strings. No numeric check runs on them, so a
        /// percentage such as "90" is kept as text.
        /// </summary>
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
        /// <summary>
        /// Sixteen surface emissivities, each a decimal parsed from invariant-culture text. A key
        /// left out of the mapping gives 0m, the same result as an explicit "0".
        /// </summary>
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
        /// <summary>
        /// For the tint, spacer, grid, frame, sash, door and extra code pairs, a non-null ...ID
        /// member means the plain member is null, and the reverse. Both are null only when neither
        /// part arrived.
        /// </summary>
        public string TintCode { get; private set; }
        public string TintCodeID { get; private set; }
        public string SpacerCode { get; private set; }
        public string SpacerCodeID { get; private set; }
        public string GridCode { get; private set; }
        public string GridCodeID { get; private set; }
        /// <summary>
        /// GridSize, FrameEmissivity and FrameAbsorptance are the only decimals outside the
        /// numbered groups. All three use the same invariant-culture parse as the thicknesses.
        /// </summary>
        public decimal GridSize { get; private set; }
        public decimal FrameEmissivity { get; private set; }
        public decimal FrameAbsorptance { get; private set; }
        public string FrameCode { get; private set; }
        public string FrameCodeID { get; private set; }
        public string SashCode { get; private set; }
        public string SashCodeID { get; private set; }
        /// <summary>
        /// Door pairs follow the same ID-or-value rule as the other code pairs, so each pair yields
        /// at most one non-null member.
        /// </summary>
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
        /// <summary>
        /// Twelve extra code pairs, handled the same way as the door pairs.
        /// </summary>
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
        /// Takes the fields already gathered for one record and assigns each property from its
        /// matching key. A null dictionary makes the foreach throw before anything is set. A parse
        /// failure in any numeric case, for example Pane1 with text "two", throws out of the
        /// constructor, so the caller never receives a half-filled instance.
        /// </summary>
        public NFRCQuestionSet(Dictionary<NFRCFields, NFRCFieldInfo> dFieldMappings)
        {
            //In this construcor we process each KVP and use it to populate the class's data fields...

            //First loop through the KVP's
            foreach (KeyValuePair<NFRCFields, NFRCFieldInfo> KeyPair in dFieldMappings)
            {
                // Dictionary keys are unique, so each property is assigned at most once, and the
                // order in which the pairs arrive has no effect on the result.
                NFRCFields theKey = KeyPair.Key;
                // Each info must be non-null, because both its ID and its Value are read right
                // away.
                NFRCFieldInfo iInfo = KeyPair.Value;

                // The ID is only consulted by the code-pair and gap fill cases. Numeric and
                // plain-text cases ignore it even when it is filled in.
                string id = iInfo.ID;
                // The raw text is used as-is, with no trimming. Surrounding spaces are kept by the
                // plain-text cases; the numeric parses generally allow leading and trailing white
                // space.
                string value = iInfo.Value;
                // A null or empty string counts as absent. For the fields with an ID, this decides
                // whether the ID or the plain value is kept.
                bool hasID = !String.IsNullOrEmpty(id);
                // Only the ID-bearing cases read hasValue. The numeric and plain cases use value
                // directly, so an empty value still reaches their assignment or parse.
                bool hasValue = !String.IsNullOrEmpty(value);

                // The CPD fields and GRPID are stored as given. Pane fields are parsed as integers.
                // Thicknesses, widths, emissivities and sizes are parsed as decimals. Fields with
                // an ID keep either an ID or a value.
                switch (theKey)
                {
                    case NFRCFields.CPDNumber:
                        // A plain copy. An empty Value stores "" here rather than null, and that
                        // difference counts in Equals.
                        CPDNumber = value;
                        break;
                    case NFRCFields.CPDProductLine:
                        CPDProductLine = value;
                        break;
                    // For fields with an ID the ID wins. When both are present, only the ...ID property
                    // is set and the plain property stays null. When neither is present, both stay
                    // null.
                    case NFRCFields.CPDManufacturerIdentifier:
                        // Example: ID "7" with Value "X1" sets CPDManufacturerIdentifierID to "7"
                        // and leaves CPDManufacturerIdentifier null. ID "" with Value "X1" does
                        // the reverse.
                        if (hasID)
                            CPDManufacturerIdentifierID = id;
                        else if (hasValue)
                            CPDManufacturerIdentifier = value;
                        break;
                    case NFRCFields.CPDIACode:
                        if (hasID)
                            CPDIACodeID = id;
                        else if (hasValue)
                            CPDIACode = value;
                        break;
                    case NFRCFields.CPDProductLineNumber:
                        CPDProductLineNumber = value;
                        break;
                    case NFRCFields.CPDProductNumber:
                        CPDProductNumber = value;
                        break;
                    case NFRCFields.CPDProductIndex:
                        CPDProductIndex = value;
                        break;
                    // GRPID is copied raw like the CPD text fields, so "" and null are stored as
                    // given.
                    case NFRCFields.GRPID:
                        GRPID = value;
                        break;
                    case NFRCFields.ManufacturerProductCode:
                        ManufacturerProductCode = value;
                        break;
                    case NFRCFields.Pane1:
                        // Convert.ToInt32 returns 0 for a null Value but throws FormatException
                        // for "" or for a non-integer such as "2.0", and OverflowException for
                        // numbers outside the int range. It parses with the current culture,
                        // unlike the decimal cases that follow.
                        Pane1 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.Pane2:
                        Pane2 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.Pane3:
                        Pane3 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.Pane4:
                        Pane4 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.Pane5:
                        Pane5 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.Pane6:
                        Pane6 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.Pane7:
                        Pane7 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.Pane8:
                        Pane8 = Convert.ToInt32(value);
                        break;
                    case NFRCFields.PaneThickness1:
                        // The invariant culture makes "." the decimal point whatever the machine's
                        // settings, so "0.125" becomes 0.125m. A null Value yields 0m, while empty
                        // or non-numeric text throws FormatException.
                        PaneThickness1 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.PaneThickness2:
                        PaneThickness2 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.PaneThickness3:
                        PaneThickness3 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.PaneThickness4:
                        PaneThickness4 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.PaneThickness5:
                        PaneThickness5 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.PaneThickness6:
                        PaneThickness6 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.PaneThickness7:
                        PaneThickness7 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.PaneThickness8:
                        PaneThickness8 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.GapWidth1:
                        // Same parse and same failure cases as the thicknesses. A width key
                        // present with null text gives the same 0m as a missing key.
                        GapWidth1 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.GapWidth2:
                        GapWidth2 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.GapWidth3:
                        GapWidth3 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.GapWidth4:
                        GapWidth4 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.GapWidth5:
                        GapWidth5 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.GapWidth6:
                        GapWidth6 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.GapWidth7:
                        GapWidth7 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    // Unlike the other fields with an ID, the ID and the value both land in GapFill1,
                    // with the ID taking priority. So an ID "12" and a value "12" give the same
                    // stored result. The same holds for the other gap fills and the gap fill
                    // percentages below.
                    case NFRCFields.GapFill1:
                        // Example: ID "" with Value "Argon" stores "Argon", and ID "4" with any
                        // Value stores "4". Nothing records which of the two the stored string
                        // came from.
                        if (hasID)
                            GapFill1 = id;
                        else if (hasValue)
                            GapFill1 = value;
                        break;
                    case NFRCFields.GapFill2:
                        if (hasID)
                            GapFill2 = id;
                        else if (hasValue)
                            GapFill2 = value;
                        break;
                    case NFRCFields.GapFill3:
                        if (hasID)
                            GapFill3 = id;
                        else if (hasValue)
                            GapFill3 = value;
                        break;
                    case NFRCFields.GapFill4:
                        if (hasID)
                            GapFill4 = id;
                        else if (hasValue)
                            GapFill4 = value;
                        break;
                    case NFRCFields.GapFill5:
                        if (hasID)
                            GapFill5 = id;
                        else if (hasValue)
                            GapFill5 = value;
                        break;
                    case NFRCFields.GapFill6:
                        if (hasID)
                            GapFill6 = id;
                        else if (hasValue)
                            GapFill6 = value;
                        break;
                    case NFRCFields.GapFill7:
                        if (hasID)
                            GapFill7 = id;
                        else if (hasValue)
                            GapFill7 = value;
                        break;
                    // Percentages are never parsed. "90" and "90.0" are therefore stored as
                    // different strings, and two records that differ only this way compare
                    // unequal.
                    case NFRCFields.GapFillPct1:
                        if (hasID)
                            GapFillPct1 = id;
                        else if (hasValue)
                            GapFillPct1 = value;
                        break;
                    case NFRCFields.GapFillPct2:
                        if (hasID)
                            GapFillPct2 = id;
                        else if (hasValue)
                            GapFillPct2 = value;
                        break;
                    case NFRCFields.GapFillPct3:
                        if (hasID)
                            GapFillPct3 = id;
                        else if (hasValue)
                            GapFillPct3 = value;
                        break;
                    case NFRCFields.GapFillPct4:
                        if (hasID)
                            GapFillPct4 = id;
                        else if (hasValue)
                            GapFillPct4 = value;
                        break;
                    case NFRCFields.GapFillPct5:
                        if (hasID)
                            GapFillPct5 = id;
                        else if (hasValue)
                            GapFillPct5 = value;
                        break;
                    case NFRCFields.GapFillPct6:
                        if (hasID)
                            GapFillPct6 = id;
                        else if (hasValue)
                            GapFillPct6 = value;
                        break;
                    case NFRCFields.GapFillPct7:
                        if (hasID)
                            GapFillPct7 = id;
                        else if (hasValue)
                            GapFillPct7 = value;
                        break;
                    case NFRCFields.EmissivitySurface1:
                        // An emissivity like "0.84" becomes 0.84m. The decimal keeps trailing
                        // zeros in its scale, but they do not affect Equals or the hash.
                        EmissivitySurface1 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface2:
                        EmissivitySurface2 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface3:
                        EmissivitySurface3 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface4:
                        EmissivitySurface4 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface5:
                        EmissivitySurface5 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface6:
                        EmissivitySurface6 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface7:
                        EmissivitySurface7 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface8:
                        EmissivitySurface8 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface9:
                        EmissivitySurface9 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface10:
                        EmissivitySurface10 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface11:
                        EmissivitySurface11 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface12:
                        EmissivitySurface12 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface13:
                        EmissivitySurface13 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface14:
                        EmissivitySurface14 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface15:
                        EmissivitySurface15 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.EmissivitySurface16:
                        EmissivitySurface16 = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.TintCode:
                        // Tint, spacer and grid codes use the paired ID-or-value rule, so a record
                        // never carries both parts of one pair.
                        if (hasID)
                            TintCodeID = id;
                        else if (hasValue)
                            TintCode = value;
                        break;
                    case NFRCFields.SpacerCode:
                        if (hasID)
                            SpacerCodeID = id;
                        else if (hasValue)
                            SpacerCode = value;
                        break;
                    case NFRCFields.GridCode:
                        if (hasID)
                            GridCodeID = id;
                        else if (hasValue)
                            GridCode = value;
                        break;
                    case NFRCFields.GridSize:
                        // Parsed like the other decimals. A missing key and a null Value both
                        // leave 0m, so the two cases cannot be told apart afterwards.
                        GridSize = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.FrameEmissivity:
                        FrameEmissivity = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.FrameAbsorptance:
                        FrameAbsorptance = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                        break;
                    case NFRCFields.FrameCode:
                        // Frame and sash codes use the same pair rule. An info whose ID and Value
                        // are both empty leaves both members null.
                        if (hasID)
                            FrameCodeID = id;
                        else if (hasValue)
                            FrameCode = value;
                        break;
                    case NFRCFields.SashCode:
                        if (hasID)
                            SashCodeID = id;
                        else if (hasValue)
                            SashCode = value;
                        break;
                    case NFRCFields.DoorDescription:
                        // The door fields below all follow the same pair rule.
                        if (hasID)
                            DoorDescriptionID = id;
                        else if (hasValue)
                            DoorDescription = value;
                        break;
                    case NFRCFields.DoorCoreFill:
                        if (hasID)
                            DoorCoreFillID = id;
                        else if (hasValue)
                            DoorCoreFill = value;
                        break;
                    case NFRCFields.DoorSubstructure:
                        if (hasID)
                            DoorSubstructureID = id;
                        else if (hasValue)
                            DoorSubstructure = value;
                        break;
                    case NFRCFields.DoorSkinMaterial:
                        if (hasID)
                            DoorSkinMaterialID = id;
                        else if (hasValue)
                            DoorSkinMaterial = value;
                        break;
                    case NFRCFields.DoorPanelMaterial:
                        if (hasID)
                            DoorPanelMaterialID = id;
                        else if (hasValue)
                            DoorPanelMaterial = value;
                        break;
                    case NFRCFields.ExtraCode1:
                        // Each extra code stores its ID when one is present, otherwise its
                        // non-empty value, otherwise nothing.
                        if (hasID)
                            ExtraCode1ID = id;
                        else if (hasValue)
                            ExtraCode1 = value;
                        break;
                    case NFRCFields.ExtraCode2:
                        if (hasID)
                            ExtraCode2ID = id;
                        else if (hasValue)
                            ExtraCode2 = value;
                        break;
                    case NFRCFields.ExtraCode3:
                        if (hasID)
                            ExtraCode3ID = id;
                        else if (hasValue)
                            ExtraCode3 = value;
                        break;
                    case NFRCFields.ExtraCode4:
                        if (hasID)
                            ExtraCode4ID = id;
                        else if (hasValue)
                            ExtraCode4 = value;
                        break;
                    case NFRCFields.ExtraCode5:
                        if (hasID)
                            ExtraCode5ID = id;
                        else if (hasValue)
                            ExtraCode5 = value;
                        break;
                    case NFRCFields.ExtraCode6:
                        if (hasID)
                            ExtraCode6ID = id;
                        else if (hasValue)
                            ExtraCode6 = value;
                        break;
                    case NFRCFields.ExtraCode7:
                        if (hasID)
                            ExtraCode7ID = id;
                        else if (hasValue)
                            ExtraCode7 = value;
                        break;
                    case NFRCFields.ExtraCode8:
                        if (hasID)
                            ExtraCode8ID = id;
                        else if (hasValue)
                            ExtraCode8 = value;
                        break;
                    case NFRCFields.ExtraCode9:
                        if (hasID)
                            ExtraCode9ID = id;
                        else if (hasValue)
                            ExtraCode9 = value;
                        break;
                    case NFRCFields.ExtraCode10:
                        if (hasID)
                            ExtraCode10ID = id;
                        else if (hasValue)
                            ExtraCode10 = value;
                        break;
                    case NFRCFields.ExtraCode11:
                        if (hasID)
                            ExtraCode11ID = id;
                        else if (hasValue)
                            ExtraCode11 = value;
                        break;
                    case NFRCFields.ExtraCode12:
                        if (hasID)
                            ExtraCode12ID = id;
                        else if (hasValue)
                            ExtraCode12 = value;
                        break;
                    // Keys with no case here are ignored without error and set nothing.
                    default:
                        break;
                }
            }
        }

        #endregion

        /// <summary>
        /// Returns the empty string for every instance, so printing or logging a record shows no
        /// field data.
        /// </summary>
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
            // Computed lazily on first use, then reused for every later call on the same instance.
            if (m_iHashCode == 0)
            {
                // Collects the text form of every property value, joined in the order reflection
                // returns the properties.
                string sValues = "";
                // GetProperties returns the public properties declared in the Properties region,
                // so every field above feeds the hash. Adding a public property makes it join both
                // the hash and Equals with no further change.
                var properties = this.GetType().GetProperties();
                foreach (var property in properties)
                {
                    // Null properties convert to an empty string. Ints use the current culture's
                    // formatting and decimals add their value-based hash, so 1.0m and 1.00m match;
                    // the result only has to stay consistent within one process.
                    object oValue = property.GetValue(this, null);
                    // Example: CPDNumber "A1" contributes "A1", Pane1 of 2 contributes "2", and
                    // PaneThickness1 of 3.0m contributes the text of 3.0m's hash, which matches
                    // that of 3.00m.
                    sValues += oValue is decimal ? ((decimal)oValue).GetHashCode().ToString() : Convert.ToString(oValue);
                }
                // Equal records produce the same text and therefore the same hash. Null and ""
                // both contribute nothing here, even though Equals tells them apart. A shared hash
                // between unequal records is allowed, because collections then fall back to
                // Equals.
                m_iHashCode = sValues.GetHashCode();
            }

            // Later calls return this stored value without touching reflection again.
            return m_iHashCode;
        }

        // Equality method so that more than one NFRCQuestionSet can be added to a collection.
        public override bool Equals(object obj)
        {
            // Only an object whose runtime type is exactly NFRCQuestionSet takes the
            // field-by-field path. Anything else, including an instance of a derived type, falls
            // back to object reference equality, which is false for any other object.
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
            // Reads the same property list as GetHashCode, so both methods judge the same members.
            var properties = this.GetType().GetProperties();
            foreach (var property in properties)
            {
                // Values come back boxed, so ints and decimals arrive as separate objects on each
                // read.
                object MyValue = property.GetValue(this, null);
                object OtherValue = property.GetValue(OtherNFRC, null);
                // This compares object references. It passes without a deeper check when both
                // values are null or are the same string instance; boxed numbers are separate
                // objects and go on to the value check.
                if (MyValue != OtherValue)
                {
                    // A null on this side and a non-null on the other returns false. Otherwise the
                    // value's own Equals decides: 3.0m equals 3.00m, while strings compare
                    // ordinally and case-sensitively, so "ar" and "AR" differ.
                    if (!(MyValue != null && MyValue.Equals(OtherValue)))
                        return false;
                }
            }
            // Reached only when every property matched. The cached hash field is not a property,
            // so a record whose hash is cached still equals one whose hash is not.
            return true;
        }

        #endregion
    }
}
