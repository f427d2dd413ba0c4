/*
 * Turns stored unit configuration data, read from a file or passed in as bytes, into the requested
 * native (zipped) or XML form. It can first pass the data through UnitConfigHash.FixUnitConfig.
 * The shorter overloads pass false for PO functionality and canceled-line loading and forward to
 * the fullest one. LoadUnitConfigurationFromBinaryData decides whether to fix and runs the fix on
 * the decompressed XML. It then fills in whichever output is missing for the desired format.
 */
using System.IO;
using ZALDETIA.CommonLibrary.Hashing;

namespace ZALDETIA.CommonLibrary
{
    public class UnitConfigurationHelper
    {
        /// <summary>
        /// Passed to Zip.UnZipData only when decompressing input for the fix step.
        /// </summary>
        private const string cPassword = "UNIT_CONFIG_ZIP_PASSWORD_PLACEHOLDER";

        public static void LoadUnitConfigurationFromFile(string FilePath, Quotation.clsLineItemMaster LineItemMaster, DesiredUnitConfigurationFormat DesiredOutputFormat, out string UnitConfigurationXML, out byte[] UnitConfigurationNative, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig)
        {
            LoadUnitConfigurationFromFile(FilePath, LineItemMaster, DesiredOutputFormat, out UnitConfigurationXML, out UnitConfigurationNative, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, false);
        }

        public static void LoadUnitConfigurationFromFile(string FilePath, Quotation.clsLineItemMaster LineItemMaster, DesiredUnitConfigurationFormat DesiredOutputFormat, out string UnitConfigurationXML, out byte[] UnitConfigurationNative, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool bEnablePOFunctionality)
        {
            LoadUnitConfigurationFromFile(FilePath, LineItemMaster, DesiredOutputFormat, out UnitConfigurationXML, out UnitConfigurationNative, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, bEnablePOFunctionality, false);
        }

        public static void LoadUnitConfigurationFromFile(string FilePath, Quotation.clsLineItemMaster LineItemMaster, DesiredUnitConfigurationFormat DesiredOutputFormat, out string UnitConfigurationXML, out byte[] UnitConfigurationNative, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig,bool bEnablePOFunctionality, bool LoadForCanceledLines)
        {
            // set initial default state of the outgoing parameters... we can change them later if necessary...
            UnitConfigurationXML = string.Empty;
            UnitConfigurationNative = null;
            NeedFixUnitConfig = false;
            // A missing file leaves the empty defaults and NeedFixUnitConfig false without raising
            // an error.
            if (File.Exists(FilePath))
            {
                byte[] btData = File.ReadAllBytes(FilePath);
                // oLIDList is null, so any fix is checked against the master's own line items.
                LoadUnitConfigurationFromBinaryData(btData, LineItemMaster, null, DesiredOutputFormat, FixUnitConfigIfAppropriate, out UnitConfigurationXML, out UnitConfigurationNative, bEnablePOFunctionality, LoadForCanceledLines);
                // True only when FixUnitConfigIfAppropriate was false and some output came back,
                // reporting that a fix was skipped.
                NeedFixUnitConfig = (!FixUnitConfigIfAppropriate && ((UnitConfigurationNative != null && UnitConfigurationNative.Length > 0) || !string.IsNullOrEmpty(UnitConfigurationXML)));
            }
        }

        public static void LoadUnitConfigurationFromBinaryData(byte[] InputData, Quotation.clsLineItemMaster LineItemMaster, Quotation.LineItemIDList oLIDList, DesiredUnitConfigurationFormat DesiredOutputFormat, bool FixXML, out string UnitConfigurationXML, out byte[] UnitConfigurationNative)
        {
            LoadUnitConfigurationFromBinaryData(InputData, LineItemMaster, oLIDList, DesiredOutputFormat, FixXML, out UnitConfigurationXML, out UnitConfigurationNative, false);
        }

        public static void LoadUnitConfigurationFromBinaryData(byte[] InputData, Quotation.clsLineItemMaster LineItemMaster, Quotation.LineItemIDList oLIDList, DesiredUnitConfigurationFormat DesiredOutputFormat, bool FixXML, out string UnitConfigurationXML, out byte[] UnitConfigurationNative, bool bEnablePOFunctionality)
        {
            LoadUnitConfigurationFromBinaryData(InputData, LineItemMaster, oLIDList, DesiredOutputFormat, FixXML, out UnitConfigurationXML, out UnitConfigurationNative, bEnablePOFunctionality, false);
        }

        public static void LoadUnitConfigurationFromBinaryData(byte[] InputData, Quotation.clsLineItemMaster LineItemMaster, Quotation.LineItemIDList oLIDList, DesiredUnitConfigurationFormat DesiredOutputFormat, bool FixXML, out string UnitConfigurationXML, out byte[] UnitConfigurationNative, bool bEnablePOFunctionality, bool LoadForCanceledLines)
        {
            // set initial default state of the outgoing parameters... we can change them later if necessary...
            UnitConfigurationNative = null;
            UnitConfigurationXML = string.Empty;
            // Null or empty input leaves null bytes and an empty string, whatever format was
            // requested.
            if ((InputData != null) && (InputData.Length != 0))
            {
                string sAdditionalErrorStuff = string.Empty;

                //This may be a preference only pseudo line item, in which case there wouldn't be any child line items to load as a unit config.
                if (LineItemMaster.LineItemCount() > 0 || (oLIDList != null && oLIDList.Count > 0))
                {
                    // Without FixXML the input bytes are taken as native and left untouched.
                    if (FixXML)
                    {
                        // we will assume for the moment that the incoming data stream is native...
                        string sDecompressed = Zip.UnZipData(InputData, cPassword);
                        bool bCanTrustNativeData;

                        // when a line item ID list is supplied, fix against it instead of the line item master.
                        if (oLIDList != null)
                        {
                            UnitConfigurationXML = ZALDETIA.CommonLibrary.Hashing.UnitConfigHash.FixUnitConfig(oLIDList, sDecompressed, ref sAdditionalErrorStuff, out bCanTrustNativeData);
                        }
                        else
                        {
                            UnitConfigurationXML = ZALDETIA.CommonLibrary.Hashing.UnitConfigHash.FixUnitConfig(LineItemMaster, sDecompressed, ref sAdditionalErrorStuff, out bCanTrustNativeData, bEnablePOFunctionality, LoadForCanceledLines);
                        }

                        // Any message from the fix is stored on the master; an empty one leaves
                        // the existing message in place.
                        if (!string.IsNullOrEmpty(sAdditionalErrorStuff))
                        {
                            LineItemMaster.LineItemControlErrorMessage = sAdditionalErrorStuff;
                        }
                        // When bCanTrustNativeData is false and XML came back, the input bytes are
                        // also kept as native, so a native request returns them rather than a
                        // re-zipped copy of the XML. In every other fix case native stays null
                        // here.
                        if (!bCanTrustNativeData && !string.IsNullOrEmpty(UnitConfigurationXML))
                        {
                            UnitConfigurationNative = InputData;
                        }
                    }
                    else
                    {
                        UnitConfigurationNative = InputData;
                    }
                }
                else
                {
                    // With no line items and no ID list there is nothing to check against, so the
                    // input is kept as native.
                    UnitConfigurationNative = InputData;
                }

                // at this point we have one or the other of the outgoing parameters set...
                // so set the one not yet set if we want to have both...
                if (DesiredOutputFormat == DesiredUnitConfigurationFormat.Native)
                {
                    // we want native...
                    if (((UnitConfigurationNative == null) || (UnitConfigurationNative.Length == 0)) && !string.IsNullOrEmpty(UnitConfigurationXML))
                    {
                        // use what is available...
                        UnitConfigurationNative = Zip.ZipData(UnitConfigurationXML);
                    }
                }
                else if (DesiredOutputFormat == DesiredUnitConfigurationFormat.XML)
                {
                    // we want xml...
                    if (string.IsNullOrEmpty(UnitConfigurationXML) && (UnitConfigurationNative != null) && (UnitConfigurationNative.Length > 0))
                    {
                        // use what is available...
                        UnitConfigurationXML = Zip.UnZipData(UnitConfigurationNative);
                    }
                }
            }
        }
    }
}
