/*
 * Loads a line item master's unit configuration from a file saved on disk near the configured
 * database location, as an IUnitConfigurationDataAccess. Each public method goes through
 * ObtainUnitConfiguration. That method derives a folder from DatabaseLocation and hands the file
 * named after the line item master ID to UnitConfigurationHelper, asking for either compressed
 * bytes or XML. When the location is empty or the folder is missing, it returns an empty string or
 * null bytes and reports that no fix is needed.
 */
using System;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.IO;

namespace FENMERO.UnitConfigurationDataAccess
{
	public class LocalUnitConfigurationDataAccess : IUnitConfigurationDataAccess
	{
		private LocalUnitConfigurationDataAccessConfiguration _configuration;

		public String DatabaseLocation
		{
			get { return this._configuration.DatabaseLocation; }
		}

		public bool EnablePOFunctionality
        {
			get { return this._configuration.EnablePOFunctionality; }
        }
		private const String sUnitConfigDirectory = "UnitConfigurations";

		public LocalUnitConfigurationDataAccess ( LocalUnitConfigurationDataAccessConfiguration configuration )
		{
			_configuration = configuration;
		}

		/// <summary>
		/// AsZipped true makes ObtainUnitConfiguration return the native byte form, so the cast to
		/// byte[] holds.
		/// </summary>
		public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, Boolean FixUnitConfigIfAppropriate, out Boolean NeedFixUnitConfig)
		{
			return (byte[])this.ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, false);
		}
		public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, Boolean FixUnitConfigIfAppropriate, out Boolean NeedFixUnitConfig, bool LoadForCanceledLines)
		{
			return (byte[])this.ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, LoadForCanceledLines);
		}

		/// <summary>
		/// Always asks the helper to fix the configuration, and discards the fix flag it reports.
		/// </summary>
		public String UnitConfiguration(clsLineItemMaster LineItemMaster)
		{
            bool NeedFixUnitConfig;
            
			return (String)this.ObtainUnitConfiguration(LineItemMaster, false, true, out NeedFixUnitConfig, false);
		}

		private Object ObtainUnitConfiguration(clsLineItemMaster LineItemMaster, Boolean AsZipped, Boolean FixUnitConfigIfAppropriate, out Boolean NeedFixUnitConfig, bool LoadForCanceledLines)
		{
			String UnitConfigurationXML = String.Empty;
			Byte[] UnitConfigurationNative = null;
			NeedFixUnitConfig = false;
			
			if (String.IsNullOrEmpty(this._configuration.DatabaseLocation) == false)
			{
				// The location is lowercased and cut at its last backslash. For example,
				// C:\Data\Main.mdb gives c:\data, and then the folder
				// c:\data\Save\UnitConfigurations\. A location with no backslash is used whole as
				// the base.
				String sTempDbFile = this._configuration.DatabaseLocation.ToLower();
				Int32 iPathLimiter;

				if (sTempDbFile.Contains("\\"))
					iPathLimiter = sTempDbFile.LastIndexOf("\\");
				else
					iPathLimiter = sTempDbFile.Length;
				String sBaseLocationPushedUp = sTempDbFile.Substring(0, iPathLimiter);

				String sUnitConfigDataFolder = sBaseLocationPushedUp + "\\Save\\";

				String sUnitConfigurationDirectory = "UnitConfigurations\\";

				
				if (Directory.Exists(sUnitConfigDataFolder + sUnitConfigurationDirectory)) 
				{
                    UnitConfigurationHelper.LoadUnitConfigurationFromFile(sUnitConfigDataFolder + sUnitConfigurationDirectory + LineItemMaster.LineItemMasterID.ToString(), 
                                                                                     LineItemMaster, 
                                                                                     AsZipped ? DesiredUnitConfigurationFormat.Native : DesiredUnitConfigurationFormat.XML, out UnitConfigurationXML, out UnitConfigurationNative, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, this.EnablePOFunctionality, LoadForCanceledLines);          
				}
			}
			// Returns only the requested form; the other output of the helper is dropped.
			if (!AsZipped)
				return UnitConfigurationXML;
			else
				return UnitConfigurationNative;
		}
	}
}
