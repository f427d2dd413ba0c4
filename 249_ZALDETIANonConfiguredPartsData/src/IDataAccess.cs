using System;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.NonConfiguredParts.Data
{
	/// <summary>
	/// The non-configured items catalogue as NonConfiguredParts and its Convertor read it: from the local
	/// parts database (LocalDataAccess) or from the server (RemoteDataAccess).
	/// </summary>
	public interface IDataAccess : IDisposable
	{
		void Initialize(string DataBaseLocation, ZALDETIAArrayList preferences, string UserObjectXML, DateTime EffectiveDate);
		bool LeadTimeVisible { get; set; }
		NonConfigItem GetItem(string Code);
		float GetItemPrice(string Code);
		int GetLeadTime(string ItemNumber);
		int GetLeadTime(Guid ID);
	}
}
