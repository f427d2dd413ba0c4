using ZALDETIA.AutoloaderLib;
using System;


namespace ZALDETIA.AutoloaderLib
{
	public class ArchiveData
	{
		private const int DEFAULT_PK_VERSIONS_TO_KEEP = 1;
		private int? m_PKVersionsToKeep;  //Defined here to combine with min and max rule.


		public ArchiveType Type { get; internal set; }

		/// <summary>
		/// Only PK and PKandImage archives carry a value; every other type reads null and ignores
		/// writes. The getter raises a missing or too-small value to the default of 1, so a stored
		/// 0 reads back as 1.
		/// </summary>
		public int? PKVersionsToKeep
		{
			get
			{
				// The clamp writes back into the field, so reading this property can change the
				// stored value.
				if ((Type.Equals(ArchiveType.PK)) || (Type.Equals(ArchiveType.PKandImage)))
				{
					if (!m_PKVersionsToKeep.HasValue)
						m_PKVersionsToKeep = DEFAULT_PK_VERSIONS_TO_KEEP;
					else if (m_PKVersionsToKeep < DEFAULT_PK_VERSIONS_TO_KEEP)
						m_PKVersionsToKeep = DEFAULT_PK_VERSIONS_TO_KEEP;

					return m_PKVersionsToKeep;
				}

				return null;
			}
			internal set
			{
				if ((Type.Equals(ArchiveType.PK)) || (Type.Equals(ArchiveType.PKandImage)))
					m_PKVersionsToKeep = value;
			}
		}

		public string CachePath { get; internal set; }

		public Guid? ConfiguratorID { get; internal set; }

		public int? ConfiguratorVersion { get; internal set; }

		/// <summary>
		/// A working path to which Configurator writes file during the configure process.
		/// These are copied to the archive file once configure process complete.
		/// Why do this?  It helps during development as we configure, review, modify and re-configure.
		/// </summary>
		public string WorkingPath { get; set; }


		/// <summary>
		/// Type is assigned before PKVersionsToKeep because the setter checks Type, and with Type
		/// unset the value passed in would be dropped.
		/// </summary>
		public ArchiveData(ArchiveType archiveType, string cachePath, int? pkversionsToKeep, int? configuratorVersion, Guid? configuratorID, string workingPath)
		{
			Type = archiveType;
			CachePath = cachePath;
			PKVersionsToKeep = pkversionsToKeep;
			ConfiguratorID = configuratorID;
			ConfiguratorVersion = configuratorVersion;
			WorkingPath = workingPath;
		}
	}
}
