/*
 * Signals that the autoloader needs updating, always with the message "UpdateAutoloader".
 */
using System;

namespace ZALDETIA.AutoloaderLib
{
	[Serializable]
	public class AutoloaderUpdateNeededException : Exception
	{
		// Constructors

		public AutoloaderUpdateNeededException()
			: base("UpdateAutoloader")
		{
		}
    
	}

}
