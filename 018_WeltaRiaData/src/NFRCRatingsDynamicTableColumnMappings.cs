/*
 * Builds two-way lookups between the column names of a dynamic NFRC ratings table and NFRCFields
 * values, checking every column along the way. The parameterised constructor upper-cases each
 * name, picks its field in one large switch and stores the pair in both dictionaries. An unknown
 * column, or a staging-only column on a non-staging table, stops construction with an exception.
 * The default constructor records only the NFRCRatings table type and leaves every dictionary
 * null. Neither constructor fills the four CPD dictionaries, so they stay null until assigned from
 * outside the class.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.Data
{
    //Internal class to simplify mapping dynamic table columns to NFRC value types
    //and I18n NFRCField names to generate globalized short codes
    internal class NFRCRatingsDynamicTableColumnMappings
    {
        /// <summary>
        /// Field-to-column lookup whose values are upper-cased column names. When two columns yield
        /// the same field, the one that comes later wins.
        /// </summary>
        public Dictionary<NFRCFields, string> TypeToNameMapping;
        /// <summary>
        /// Column-to-field lookup keyed by upper-cased name, so a name must be upper-cased before
        /// lookup; for example "Pane1" is found only as "PANE1".
        /// </summary>
        public Dictionary<string, NFRCFields> NameToTypeMapping;
        /// <summary>
        /// Decides whether the staging-only columns are accepted, and is named in the error text
        /// when a column is rejected.
        /// </summary>
        public NFRCRatingsTableTypes NFRCRatingsTableType;
        //CPD extensions - required since CPD identifiers need to use alphanumeric values instead of basic numeric numbers
        //However, the dynamic SML tables/views need to then convert those alphanumeric values to their numeric equivalents to
        //allow WMED to use them
        public Dictionary<string, int> CPDManufacturerIdentifierMapping;
        /// <summary>
        /// Neither constructor assigns this or the three dictionaries below, so all four stay null
        /// until set from outside the class.
        /// </summary>
        public Dictionary<string, int> CPDIACodeMapping;
        /// <summary>
        /// Reverse lookups from the numeric value back to the alphanumeric identifier, paired with
        /// the two forward maps above.
        /// </summary>
        public Dictionary<int, string> CPDManufacturerIdentifierReverseMapping;
        public Dictionary<int, string> CPDIACodeReverseMapping;

        //Default constructor used for NFRCRatings only configurations
        public NFRCRatingsDynamicTableColumnMappings()
        {
            // Only the table type is set here. TypeToNameMapping and NameToTypeMapping stay null,
            // so any lookup through them on an instance built this way throws
            // NullReferenceException.
            NFRCRatingsTableType = NFRCRatingsTableTypes.NFRCRatings;
        }

        /// <summary>
        /// Checks and maps every column in one pass, in the order the enumerable gives them. The
        /// constructor either finishes with every column mapped or throws at the first bad one.
        /// </summary>
        public NFRCRatingsDynamicTableColumnMappings(IEnumerable<string> NFRCRatingsDynamicTableColumns, NFRCRatingsTableTypes TableType)
        {
            // Both dictionaries are created before the loop, so an empty column list gives two
            // empty dictionaries rather than null ones.
            TypeToNameMapping = new Dictionary<NFRCFields, string>();
            NameToTypeMapping = new Dictionary<string, NFRCFields>();

            // The staging check inside the loop reads the TableType parameter, not this field;
            // both hold the same value.
            NFRCRatingsTableType = TableType;
            // A null column list throws NullReferenceException at foreach, and a null element
            // throws at ToUpper below.
            foreach (var I in NFRCRatingsDynamicTableColumns)
            {
                // Starts true, so every named case accepts its column. Only the staging-only cases
                // and the default branch can turn it false.
                bool FoundColumn = true;
                // ToUpper uses the current culture and makes matching case-insensitive; for
                // example "gapWidth1Dec" becomes "GAPWIDTH1DEC" and maps to GapWidth1. The
                // upper-cased form, not the original, is what both dictionaries store.
                var KeyStr = I.ToUpper();

                // NoNFRCField is the fallback. It survives only for the staging-only columns,
                // which set no field of their own.
                var V = NFRCFields.NoNFRCField;
                // Every case label is upper-case to match the normalised KeyStr. Names with a DEC
                // or ID suffix map to fields that drop the suffix.
                switch (KeyStr)
                {
                    // These three columns carry no NFRCFields value. They are accepted for a
                    // staging table and rejected for any other.
                    case "MANUFACTURERPRODUCTCODE": //exists in staging table only
                    case "MANUFACTURERPRODUCTCODEREMAINDER": //exists in staging table only
                    case "CONFIGURATION": //exists in staging table only
                        {
                            // Example: "CONFIGURATION" on an NFRCRatingsStaging table keeps
                            // FoundColumn true and V as NoNFRCField. On an NFRCRatings table
                            // FoundColumn becomes false, and the constructor throws.
                            FoundColumn = (TableType == NFRCRatingsTableTypes.NFRCRatingsStaging);
                            break;
                        }
                    //enhancements required to support the CPD format
                    case "CPDMANUFACTURERIDENTIFIERID":
                        {
                            // The five CPD columns are accepted for any table type, as is every
                            // other named column below.
                            V = NFRCFields.CPDManufacturerIdentifier;
                            break;
                        }
                    case "CPDIACODEID":
                        {
                            V = NFRCFields.CPDIACode;
                            break;
                        }
                    case "CPDPRODUCTLINENUMBER":
                        {
                            V = NFRCFields.CPDProductLineNumber;
                            break;
                        }
                    case "CPDPRODUCTNUMBER":
                        {
                            V = NFRCFields.CPDProductNumber;
                            break;
                        }
                    case "CPDPRODUCTINDEX":
                        {
                            V = NFRCFields.CPDProductIndex;
                            break;
                        }
                    case "GRPID":
                        {
                            V = NFRCFields.GRPID;
                            break;
                        }
                    // Eight pane columns, PANE1 to PANE8, each map to the field with the same
                    // number. A ninth pane column would reach the default branch and throw.
                    case "PANE1":
                        {
                            V = NFRCFields.Pane1;
                            break;
                        }
                    case "PANE2":
                        {
                            V = NFRCFields.Pane2;
                            break;
                        }
                    case "PANE3":
                        {
                            V = NFRCFields.Pane3;
                            break;
                        }
                    case "PANE4":
                        {
                            V = NFRCFields.Pane4;
                            break;
                        }
                    case "PANE5":
                        {
                            V = NFRCFields.Pane5;
                            break;
                        }
                    case "PANE6":
                        {
                            V = NFRCFields.Pane6;
                            break;
                        }
                    case "PANE7":
                        {
                            V = NFRCFields.Pane7;
                            break;
                        }
                    case "PANE8":
                        {
                            V = NFRCFields.Pane8;
                            break;
                        }
                    // The pane thickness columns match the eight pane columns, with DEC dropped
                    // from the field name.
                    case "PANETHICKNESS1DEC":
                        {
                            V = NFRCFields.PaneThickness1;
                            break;
                        }
                    case "PANETHICKNESS2DEC":
                        {
                            V = NFRCFields.PaneThickness2;
                            break;
                        }
                    case "PANETHICKNESS3DEC":
                        {
                            V = NFRCFields.PaneThickness3;
                            break;
                        }
                    case "PANETHICKNESS4DEC":
                        {
                            V = NFRCFields.PaneThickness4;
                            break;
                        }
                    case "PANETHICKNESS5DEC":
                        {
                            V = NFRCFields.PaneThickness5;
                            break;
                        }
                    case "PANETHICKNESS6DEC":
                        {
                            V = NFRCFields.PaneThickness6;
                            break;
                        }
                    case "PANETHICKNESS7DEC":
                        {
                            V = NFRCFields.PaneThickness7;
                            break;
                        }
                    case "PANETHICKNESS8DEC":
                        {
                            V = NFRCFields.PaneThickness8;
                            break;
                        }
                    // Gap width columns stop at seven, one fewer than the pane columns, so
                    // GAPWIDTH8DEC is not recognised and throws.
                    case "GAPWIDTH1DEC":
                        {
                            V = NFRCFields.GapWidth1;
                            break;
                        }
                    case "GAPWIDTH2DEC":
                        {
                            V = NFRCFields.GapWidth2;
                            break;
                        }
                    case "GAPWIDTH3DEC":
                        {
                            V = NFRCFields.GapWidth3;
                            break;
                        }
                    case "GAPWIDTH4DEC":
                        {
                            V = NFRCFields.GapWidth4;
                            break;
                        }
                    case "GAPWIDTH5DEC":
                        {
                            V = NFRCFields.GapWidth5;
                            break;
                        }
                    case "GAPWIDTH6DEC":
                        {
                            V = NFRCFields.GapWidth6;
                            break;
                        }
                    case "GAPWIDTH7DEC":
                        {
                            V = NFRCFields.GapWidth7;
                            break;
                        }
                    // Gap fill columns also run from 1 to 7, and their field names drop the ID
                    // suffix.
                    case "GAPFILL1ID":
                        {
                            V = NFRCFields.GapFill1;
                            break;
                        }
                    case "GAPFILL2ID":
                        {
                            V = NFRCFields.GapFill2;
                            break;
                        }
                    case "GAPFILL3ID":
                        {
                            V = NFRCFields.GapFill3;
                            break;
                        }
                    case "GAPFILL4ID":
                        {
                            V = NFRCFields.GapFill4;
                            break;
                        }
                    case "GAPFILL5ID":
                        {
                            V = NFRCFields.GapFill5;
                            break;
                        }
                    case "GAPFILL6ID":
                        {
                            V = NFRCFields.GapFill6;
                            break;
                        }
                    case "GAPFILL7ID":
                        {
                            V = NFRCFields.GapFill7;
                            break;
                        }
                    // Gap fill percentage columns follow the same 1 to 7 numbering and map to
                    // GapFillPct fields, which are separate from the GapFill fields above.
                    case "GAPFILLPCT1ID":
                        {
                            V = NFRCFields.GapFillPct1;
                            break;
                        }
                    case "GAPFILLPCT2ID":
                        {
                            V = NFRCFields.GapFillPct2;
                            break;
                        }
                    case "GAPFILLPCT3ID":
                        {
                            V = NFRCFields.GapFillPct3;
                            break;
                        }
                    case "GAPFILLPCT4ID":
                        {
                            V = NFRCFields.GapFillPct4;
                            break;
                        }
                    case "GAPFILLPCT5ID":
                        {
                            V = NFRCFields.GapFillPct5;
                            break;
                        }
                    case "GAPFILLPCT6ID":
                        {
                            V = NFRCFields.GapFillPct6;
                            break;
                        }
                    case "GAPFILLPCT7ID":
                        {
                            V = NFRCFields.GapFillPct7;
                            break;
                        }
                    // Sixteen emissivity surface columns, twice the pane count, each map to the
                    // surface field with the same number.
                    case "EMISSIVITYSURFACE1DEC":
                        {
                            V = NFRCFields.EmissivitySurface1;
                            break;
                        }
                    case "EMISSIVITYSURFACE2DEC":
                        {
                            V = NFRCFields.EmissivitySurface2;
                            break;
                        }
                    case "EMISSIVITYSURFACE3DEC":
                        {
                            V = NFRCFields.EmissivitySurface3;
                            break;
                        }
                    case "EMISSIVITYSURFACE4DEC":
                        {
                            V = NFRCFields.EmissivitySurface4;
                            break;
                        }
                    case "EMISSIVITYSURFACE5DEC":
                        {
                            V = NFRCFields.EmissivitySurface5;
                            break;
                        }
                    case "EMISSIVITYSURFACE6DEC":
                        {
                            V = NFRCFields.EmissivitySurface6;
                            break;
                        }
                    case "EMISSIVITYSURFACE7DEC":
                        {
                            V = NFRCFields.EmissivitySurface7;
                            break;
                        }
                    case "EMISSIVITYSURFACE8DEC":
                        {
                            V = NFRCFields.EmissivitySurface8;
                            break;
                        }
                    case "EMISSIVITYSURFACE9DEC":
                        {
                            V = NFRCFields.EmissivitySurface9;
                            break;
                        }
                    case "EMISSIVITYSURFACE10DEC":
                        {
                            V = NFRCFields.EmissivitySurface10;
                            break;
                        }
                    case "EMISSIVITYSURFACE11DEC":
                        {
                            V = NFRCFields.EmissivitySurface11;
                            break;
                        }
                    case "EMISSIVITYSURFACE12DEC":
                        {
                            V = NFRCFields.EmissivitySurface12;
                            break;
                        }
                    case "EMISSIVITYSURFACE13DEC":
                        {
                            V = NFRCFields.EmissivitySurface13;
                            break;
                        }
                    case "EMISSIVITYSURFACE14DEC":
                        {
                            V = NFRCFields.EmissivitySurface14;
                            break;
                        }
                    case "EMISSIVITYSURFACE15DEC":
                        {
                            V = NFRCFields.EmissivitySurface15;
                            break;
                        }
                    case "EMISSIVITYSURFACE16DEC":
                        {
                            V = NFRCFields.EmissivitySurface16;
                            break;
                        }
                    // Tint, spacer and grid columns. GRIDSIZEDEC is the only one here that drops
                    // DEC rather than ID.
                    case "TINTCODEID":
                        {
                            V = NFRCFields.TintCode;
                            break;
                        }
                    case "SPACERCODEID":
                        {
                            V = NFRCFields.SpacerCode;
                            break;
                        }
                    case "GRIDCODEID":
                        {
                            V = NFRCFields.GridCode;
                            break;
                        }
                    case "GRIDSIZEDEC":
                        {
                            V = NFRCFields.GridSize;
                            break;
                        }
                    // Frame emissivity and absorptance drop DEC, while the frame and sash code
                    // columns below drop ID.
                    case "FRAMEEMISSIVITYDEC":
                        {
                            V = NFRCFields.FrameEmissivity;
                            break;
                        }
                    case "FRAMEABSORPTANCEDEC":
                        {
                            V = NFRCFields.FrameAbsorptance;
                            break;
                        }
                    case "FRAMECODEID":
                        {
                            V = NFRCFields.FrameCode;
                            break;
                        }
                    case "SASHCODEID":
                        {
                            V = NFRCFields.SashCode;
                            break;
                        }
                    // Five door columns, each mapped to the door field of the same name without
                    // the ID suffix.
                    case "DOORDESCRIPTIONID":
                        {
                            V = NFRCFields.DoorDescription;
                            break;
                        }
                    case "DOORCOREFILLID":
                        {
                            V = NFRCFields.DoorCoreFill;
                            break;
                        }
                    case "DOORSUBSTRUCTUREID":
                        {
                            V = NFRCFields.DoorSubstructure;
                            break;
                        }
                    case "DOORSKINMATERIALID":
                        {
                            V = NFRCFields.DoorSkinMaterial;
                            break;
                        }
                    case "DOORPANELMATERIALID":
                        {
                            V = NFRCFields.DoorPanelMaterial;
                            break;
                        }
                    // Output columns lose the OUTPUT prefix and DEC suffix in their field names;
                    // for example OUTPUTUFACTORDEC becomes UFactor.
                    case "OUTPUTUFACTORDEC":
                        {
                            V = NFRCFields.UFactor;
                            break;
                        }
                    case "OUTPUTSHGCDEC":
                        {
                            V = NFRCFields.SHGC;
                            break;
                        }
                    case "OUTPUTVTDEC":
                        {
                            V = NFRCFields.VT;
                            break;
                        }
                    // OUTPUTCR and OUTPUTEXTRAFIELDS have no DEC suffix, so each field keeps the
                    // rest of the name after OUTPUT.
                    case "OUTPUTCR":
                        {
                            V = NFRCFields.CR;
                            break;
                        }
                    case "OUTPUTEXTRAFIELDS":
                        {
                            V = NFRCFields.ExtraFields;
                            break;
                        }
                    // Twelve extra code columns, EXTRACODE1ID to EXTRACODE12ID, each drop ID in
                    // the field name.
                    case "EXTRACODE1ID":
                        {
                            V = NFRCFields.ExtraCode1;
                            break;
                        }
                    case "EXTRACODE2ID":
                        {
                            V = NFRCFields.ExtraCode2;
                            break;
                        }
                    case "EXTRACODE3ID":
                        {
                            V = NFRCFields.ExtraCode3;
                            break;
                        }
                    case "EXTRACODE4ID":
                        {
                            V = NFRCFields.ExtraCode4;
                            break;
                        }
                    case "EXTRACODE5ID":
                        {
                            V = NFRCFields.ExtraCode5;
                            break;
                        }
                    case "EXTRACODE6ID":
                        {
                            V = NFRCFields.ExtraCode6;
                            break;
                        }
                    case "EXTRACODE7ID":
                        {
                            V = NFRCFields.ExtraCode7;
                            break;
                        }
                    case "EXTRACODE8ID":
                        {
                            V = NFRCFields.ExtraCode8;
                            break;
                        }
                    case "EXTRACODE9ID":
                        {
                            V = NFRCFields.ExtraCode9;
                            break;
                        }
                    case "EXTRACODE10ID":
                        {
                            V = NFRCFields.ExtraCode10;
                            break;
                        }
                    case "EXTRACODE11ID":
                        {
                            V = NFRCFields.ExtraCode11;
                            break;
                        }
                    case "EXTRACODE12ID":
                        {
                            V = NFRCFields.ExtraCode12;
                            break;
                        }
                    // Any name not listed above, including an empty string, lands here and makes
                    // the constructor throw.
                    default:
                        {
                            FoundColumn = false;
                            break;
                        }
                }

                if (FoundColumn)
                {
                    // Indexer assignment overwrites instead of throwing, so repeated columns such
                    // as "Pane1" and "PANE1" leave one entry in each dictionary.
                    NameToTypeMapping[KeyStr] = V;
                    // For a staging table, each staging-only column overwrites
                    // TypeToNameMapping[NoNFRCField]. With MANUFACTURERPRODUCTCODE followed by
                    // CONFIGURATION, it ends up holding "CONFIGURATION", while NameToTypeMapping
                    // keeps both names.
                    TypeToNameMapping[V] = KeyStr;
                }
                else
                {
                    // The message shows the table type and the column name as given, before
                    // upper-casing, for example "Invalid NFRCRatings field: Configuration". The
                    // partly built dictionaries are lost along with the failed object.
                    throw new Exception(string.Format("Invalid {0} field: {1}", TableType.ToString(), I));
                }
            }
        }
    }
}
