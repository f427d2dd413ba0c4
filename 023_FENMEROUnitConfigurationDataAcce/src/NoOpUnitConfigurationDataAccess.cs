/*
 * Implements IUnitConfigurationDataAccess with no storage behind it: every call returns an empty
 * location, false for EnablePOFunctionality, an empty XML string or null bytes, and reports that
 * no fix is needed.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace FENMERO.UnitConfigurationDataAccess
{
	public class NoOpUnitConfigurationDataAccess : IUnitConfigurationDataAccess
	{

		public String DatabaseLocation
		{
			get { return String.Empty; }
		}
		public bool EnablePOFunctionality
        {
			get { return false; }
        }




        public string UnitConfiguration(clsLineItemMaster LineItemMaster)
		{
			return String.Empty;
		}

		public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, Boolean FixUnitConfigIfAppropriate, out Boolean NeedFixUnitConfig)
		{
			NeedFixUnitConfig = false;
			return null;
		}
		public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, Boolean FixUnitConfigIfAppropriate, out Boolean NeedFixUnitConfig, bool LoadForCanceledLines)
		{
			NeedFixUnitConfig = false;
			return null;
		}


	}
}
