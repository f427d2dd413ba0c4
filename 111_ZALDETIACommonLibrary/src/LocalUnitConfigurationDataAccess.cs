/*
 * Loads a line item master's unit configuration from a file in a Save\UnitConfigurations folder
 * beside the configured database location. It returns the data either as native zipped bytes or as
 * XML text. All three public calls go through ObtainUnitConfiguration, which builds the path and
 * hands file reading, fixing and format conversion to
 * UnitConfigurationHelper.LoadUnitConfigurationFromFile. An empty DatabaseLocation or a missing
 * folder gives null bytes or an empty string.
 */
using System;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Quotation;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    public class LocalUnitConfigurationDataAccess : IUnitConfigurationDataAccess
    {
        const string sLines = "Lines";
        const string sDirectorySufix = "-D";
        const string sUnitConfigDirectory = "UnitConfigurations";
        /// <summary>
        /// The last segment of this path is dropped to find the folder that holds Save; an empty
        /// value means nothing is loaded.
        /// </summary>
        private string m_sDatabaseLocation;
        private int m_iSchemaVersion;

        public int SchemaVersion{get { return m_iSchemaVersion; } set { m_iSchemaVersion = value; }}
        public string DatabaseLocation { get { return m_sDatabaseLocation; } set{m_sDatabaseLocation = value;}}

        public bool EnablePOFunctionality { get; set; }

        public LocalUnitConfigurationDataAccess()
        {
            m_sDatabaseLocation = "";
        }

        public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig)
        {
            return (byte[])ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, false);
        }

        public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool LoadForCanceledLines)
        {
            return (byte[])ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, LoadForCanceledLines);
        }

        public string UnitConfiguration(clsLineItemMaster LineItemMaster)
        {
            bool bNeedsFix;
            // The XML overload always asks for a fix and discards the flag that says whether one
            // was needed.
            return (string)ObtainUnitConfiguration(LineItemMaster, false, true, out bNeedsFix, false);
        }

        private object ObtainUnitConfiguration(clsLineItemMaster LineItemMaster, bool AsZipped, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool LoadForCanceledLines)
        {
            string sUnitConfigXML = string.Empty;
            byte[] btUnitConfigNative = null;
            NeedFixUnitConfig = false;

            if (!string.IsNullOrEmpty(m_sDatabaseLocation))
            {
                String LowerCaseFirstSeg = m_sDatabaseLocation.ToLower();

                // Only the part before the last backslash is kept, lowercased. For example
                // C:\Data\Quotes.mdf becomes c:\data, and the file read is
                // c:\data\Save\UnitConfigurations\<LineItemMasterID>. A location with no backslash
                // is used whole.
                if (LowerCaseFirstSeg.Contains("\\"))
                {
                    //strip off anything after the last "\\"
                    LowerCaseFirstSeg = LowerCaseFirstSeg.Substring(0, LowerCaseFirstSeg.LastIndexOf("\\"));
                }

                String saveDataPath = LowerCaseFirstSeg + "\\Save\\";
                String UnitConfigurationPath = sUnitConfigDirectory + "\\";

                if (Directory.Exists(saveDataPath + UnitConfigurationPath))
                {
                    // The file name is the master's ID with no extension. A missing file leaves
                    // the empty defaults, and the helper sets NeedFixUnitConfig only when fixing
                    // was not requested and data came back.
                    UnitConfigurationHelper.LoadUnitConfigurationFromFile(saveDataPath + UnitConfigurationPath + LineItemMaster.LineItemMasterID.ToString(), LineItemMaster, (AsZipped ? DesiredUnitConfigurationFormat.Native : DesiredUnitConfigurationFormat.XML), out sUnitConfigXML, out btUnitConfigNative, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, this.EnablePOFunctionality, LoadForCanceledLines);
                }
            }

            if (AsZipped)
            {
                return btUnitConfigNative;
            }
            else
            {
                return sUnitConfigXML;
            }
        }
    }
}
