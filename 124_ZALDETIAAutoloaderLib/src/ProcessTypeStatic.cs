using ZALDETIA.AutoloaderLib;


namespace ZALDETIA.AutoloaderLib
{
	public class ProcessTypeStatic
	{
		//You cannot restart while retrieving pk info or file copying processing.
		public static bool IsRestartable(ProcessType processType)
		{
			return ((processType != ProcessType.RetrievePKServerInfo) && (processType != ProcessType.FileCopy));
		}  
	}
}
