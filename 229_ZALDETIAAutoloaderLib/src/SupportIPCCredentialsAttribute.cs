using System;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// When applied to an application program that can understand IPC redirection for credentials should
	/// place this on the class.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class SupportIPCCredentialsAttribute : Attribute
	{
		/// <summary>
		/// Marker only, it carries no data.
		/// </summary>
		public SupportIPCCredentialsAttribute()
		{
		}
	}
}
