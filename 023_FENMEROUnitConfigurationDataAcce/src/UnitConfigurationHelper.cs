/*
 * Turns stored unit configuration data, read from a file or passed in as bytes, into whichever
 * form the caller asks for: an XML string or compressed native bytes. The overload chains fill
 * missing flags with false and end in the fullest LoadUnitConfigurationFromBinaryData. That method
 * may unzip the data, run UnitConfigHash.FixUnitConfig against the line item master or an ID list,
 * and copy any evaluation error onto the line item master. It then zips or unzips to supply the
 * requested form when only the other one is present.
 */
using System;
using System.IO;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Hashing;
using ZALDETIA.CommonLibrary.Quotation;

namespace FENMERO.UnitConfigurationDataAccess
{
	public class UnitConfigurationHelper
	{
		/// <summary>
		/// Password passed to Zip.UnZipData for the fix step.
		/// </summary>
		private const String cPassword = "ZIP_PASSWORD_PLACEHOLDER";
        public static void LoadUnitConfigurationFromFile(String FilePath, clsLineItemMaster LineItemMaster, DesiredUnitConfigurationFormat DesiredOutputFormat, out String UnitConfigurationXML, out Byte[] UnitConfigurationNative, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig)
        {
            LoadUnitConfigurationFromFile(FilePath, LineItemMaster, DesiredOutputFormat, out UnitConfigurationXML, out UnitConfigurationNative, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, false);
        }
        public static void LoadUnitConfigurationFromFile(String FilePath, clsLineItemMaster LineItemMaster, DesiredUnitConfigurationFormat DesiredOutputFormat, out String UnitConfigurationXML, out Byte[] UnitConfigurationNative, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool bEnablePOFunctionality)
        {
            LoadUnitConfigurationFromFile(FilePath, LineItemMaster, DesiredOutputFormat, out UnitConfigurationXML, out UnitConfigurationNative, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, bEnablePOFunctionality, false);
        }
        /// <summary>
        /// A missing file leaves the XML empty, the bytes null and NeedFixUnitConfig false.
        /// </summary>
        public static void LoadUnitConfigurationFromFile(String FilePath, clsLineItemMaster LineItemMaster, DesiredUnitConfigurationFormat DesiredOutputFormat, out String UnitConfigurationXML, out Byte[] UnitConfigurationNative, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool bEnablePOFunctionality, bool LoadForCanceledLines)
        {			
			UnitConfigurationXML = String.Empty;
			UnitConfigurationNative = null;
			NeedFixUnitConfig = false;
			
			if (File.Exists(FilePath))
			{
				LoadUnitConfigurationFromBinaryData(File.ReadAllBytes(FilePath), LineItemMaster, null, DesiredOutputFormat, FixUnitConfigIfAppropriate, out UnitConfigurationXML, out UnitConfigurationNative, bEnablePOFunctionality, LoadForCanceledLines);
				// True only when fixing wasn't requested and some data came back. For example, no
				// fix with 10 bytes loaded gives true, while a fix request always gives false.
				NeedFixUnitConfig = FixUnitConfigIfAppropriate == false && ((UnitConfigurationNative != null && UnitConfigurationNative.Length > 0) || (!String.IsNullOrEmpty(UnitConfigurationXML)));
			}
        }
		public static void LoadUnitConfigurationFromBinaryData(Byte[] InputData, clsLineItemMaster LineItemMaster, LineItemIDList oLIDList, DesiredUnitConfigurationFormat DesiredOutputFormat, bool FixXML, out String UnitConfigurationXML, out Byte[] UnitConfigurationNative)
		{
			LoadUnitConfigurationFromBinaryData(InputData, LineItemMaster, oLIDList, DesiredOutputFormat, FixXML, out UnitConfigurationXML, out UnitConfigurationNative, false);
		}
		public static void LoadUnitConfigurationFromBinaryData(Byte[] InputData, clsLineItemMaster LineItemMaster, LineItemIDList oLIDList, DesiredUnitConfigurationFormat DesiredOutputFormat, bool FixXML, out String UnitConfigurationXML, out Byte[] UnitConfigurationNative, bool bEnablePOFunctionality)
		{
			LoadUnitConfigurationFromBinaryData(InputData, LineItemMaster, oLIDList, DesiredOutputFormat, FixXML, out UnitConfigurationXML, out UnitConfigurationNative, bEnablePOFunctionality, false);
		}
		/// <summary>
		/// Null or empty input leaves the outputs as null bytes and an empty string.
		/// </summary>
		public static void LoadUnitConfigurationFromBinaryData(Byte[] InputData, clsLineItemMaster LineItemMaster, LineItemIDList oLIDList, DesiredUnitConfigurationFormat DesiredOutputFormat, bool FixXML, out String UnitConfigurationXML, out Byte[] UnitConfigurationNative, bool bEnablePOFunctionality, bool LoadForCanceledLines)
		{
			UnitConfigurationNative = null;
			UnitConfigurationXML = String.Empty;
			
			if (InputData != null && InputData.Length > 0)
			{
				String sEvaluationErrorMessage = String.Empty;				
				
				// Fixing applies only when there is something to check against, either line items
				// on the master or a non-empty ID list; otherwise the input bytes pass through as
				// the native form.
				if (LineItemMaster.LineItemCount() > 0 || (oLIDList != null && oLIDList.Count > 0))
				{
					if (FixXML)
					{
						String sZippedUnitConfigXML = Zip.UnZipData(InputData, cPassword);
												
						// Has fix xml been applied?
						Boolean StringModified = false;
                        // When an ID list is given, it is used for the fix in place of the line
                        // item master.
                        if (oLIDList != null)
                            UnitConfigurationXML = UnitConfigHash.FixUnitConfig(oLIDList, sZippedUnitConfigXML, ref sEvaluationErrorMessage, out StringModified);
                        else
                            UnitConfigurationXML = UnitConfigHash.FixUnitConfig(LineItemMaster, sZippedUnitConfigXML, ref sEvaluationErrorMessage, out StringModified, bEnablePOFunctionality, LoadForCanceledLines);

						if (!String.IsNullOrEmpty(sEvaluationErrorMessage))
							LineItemMaster.LineItemControlErrorMessage = sEvaluationErrorMessage;
                        
						// We should only save this if better (i.e. no modifications) and it creates some XML as a string.
						if (StringModified == false && !String.IsNullOrEmpty(UnitConfigurationXML))
							UnitConfigurationNative = InputData;
					}
					else
						UnitConfigurationNative = InputData;
				}
				else
					UnitConfigurationNative = InputData;
				
				// Update output values
				if (DesiredOutputFormat == DesiredUnitConfigurationFormat.Native)
				{
					// If the native version doesn't exist, make it
					if ((UnitConfigurationNative == null || UnitConfigurationNative.Length == 0) && !String.IsNullOrEmpty(UnitConfigurationXML))
						UnitConfigurationNative = Zip.ZipData(UnitConfigurationXML);
				}
				else if (DesiredOutputFormat == DesiredUnitConfigurationFormat.XML)
				{
					// If the XML version doesn't exist, make it
					if (String.IsNullOrEmpty(UnitConfigurationXML) && UnitConfigurationNative != null && UnitConfigurationNative.Length > 0)
						UnitConfigurationXML = Zip.UnZipData(UnitConfigurationNative);
				}
			}
		}
	}
}
