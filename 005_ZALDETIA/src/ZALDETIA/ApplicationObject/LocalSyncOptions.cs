// LocalSyncOptions (used by LocalSynchronizationBusinessLogic): what GetDataForLocalSync is asked for, sent as XML
// (<LocalSyncOptions SyncType=".."/>).
using System.Xml.Linq;
using WeltaRia.WebCommon;

namespace ZALDETIA.ApplicationObject
{
	public class LocalSyncOptions
	{
		public LocalSyncType SyncType { get; private set; }

		public LocalSyncOptions(LocalSyncType syncType)
		{
			SyncType = syncType;
		}

		public string GetSerialization()
		{
			return new XElement("LocalSyncOptions", new XAttribute("SyncType", SyncType)).ToString(SaveOptions.DisableFormatting);
		}
	}
}
