/*
 * Fills a clsMachineInfo with processor, computer, operating system, disk, .NET Framework and
 * local application details, taken from the runtime, WMI classes, the file system and a version
 * file. GetMachineInformation runs the collectors one after another, and each writes straight into
 * the shared object. Every collector catches its own exceptions, so a failure leaves its remaining
 * fields as they were and the next collector still runs. Disk details are only filled into
 * LogicalDisk entries already present in mi.LogicalDisks, while .NET and application entries are
 * appended, with a fallback entry when nothing usable was found. Numbers are turned into
 * comma-grouped strings with units by InsertComma.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

using System.Management;

namespace ZALDETIA.AutoloaderLib.Shared
{
	public static class MachineInfoFiller
	{
		/// <summary>
		/// Appended to the parent of the system directory, e.g. C:\Windows\System32 becomes
		/// C:\Windows\Microsoft.NET\Framework\.
		/// </summary>
		private const string DOT_NET_FOLDER = @"\Microsoft.NET\Framework\";
		private const string NO_DOT_NET = "Microsoft .Net Framework folder is corrupted";
		/// <summary>
		/// Digit group size used by InsertComma.
		/// </summary>
		private const int INS_COMMA = 3;

		/// <summary>
		/// Nothing escapes this call, even for a null mi, because each collector's bare catch
		/// absorbs the NullReferenceException.
		/// </summary>
		public static void GetMachineInformation(clsMachineInfo mi)
		{
			GetEnvironmentInfo(mi);
			GetProcessorInfo(mi);
			GetComputerSystemInfo(mi);
			GetOperatingSystemInfo(mi);
			GetLogicalDisksInfo(mi);
			GetDotNetVersions(mi);
			GetApplicationsVersion(mi);
		}

		private static void  GetEnvironmentInfo(clsMachineInfo mi)
		{	
			try
			{	
				// Environment.Version is the runtime running this code; the list of installed
				// frameworks comes from GetDotNetVersions.
				mi.DotNetVersion = System.Environment.Version.ToString();
				mi.EnvVersion = System.Environment.OSVersion.ToString();
			}
			catch 
			{
			}		
		}

		private static void GetProcessorInfo(clsMachineInfo mi)
		{		
			try
			{
				// local variables
				ManagementClass mc = null;
				ManagementObjectCollection moc = null;
				ManagementObject mo;
				PropertyDataCollection pdc = null;
						
				// get the first processor object.
				mc = new ManagementClass("Win32_Processor");
				moc = mc.GetInstances();
				ManagementObjectCollection.ManagementObjectEnumerator enumerator = moc.GetEnumerator();
				// Only the first instance is read, and MoveNext's result is not checked, so an
				// empty collection ends in the outer catch with no processor fields set.
				enumerator.MoveNext();
				mo = (ManagementObject)enumerator.Current;

				pdc = mo.Properties;
				// A null property value throws here and skips every later field of this method.
				mi.ProcessorName = pdc["Name"].Value.ToString();
				// The raw numeric code is stored first so it stays in place if the enum conversion
				// below fails.
				mi.ProcessorArchitecture = pdc["Architecture"].Value.ToString();          
				// set processor architecture.
				try
				{
					EnumConverter e = new EnumConverter(typeof(ProcessorArchitectureType));
					// If parsing or conversion throws, the inner catch keeps the numeric string.
					mi.ProcessorArchitecture = e.ConvertToString(int.Parse(mi.ProcessorArchitecture));                        
				}
				catch
				{
				}
				
				mi.ProcessorFamily = pdc["Family"].Value.ToString();
				// set processor family.
				try
				{
					EnumConverter e = new EnumConverter(typeof(ProcessorFamilyType));
					mi.ProcessorFamily = e.ConvertToString(int.Parse(mi.ProcessorFamily));                        
				}
				catch
				{
				}

				mi.ProcessorManufacturer = pdc["Manufacturer"].Value.ToString();
				string maxClockSpeed = pdc["MaxClockSpeed"].Value.ToString();
				// e.g. "3400" becomes "3,400", stored as "~3,400 MHz".
				maxClockSpeed = InsertComma(maxClockSpeed);
				mi.ProcessorMaxClockSpeed = "~" + maxClockSpeed + " MHz";
			}
			catch
			{
			}
		}

		/// <summary>
		/// Same first-instance pattern as GetProcessorInfo; one null property stops the rest.
		/// </summary>
		public static void GetComputerSystemInfo(clsMachineInfo mi)
		{
			try
			{
				// local variables
				ManagementClass mc = null;
				ManagementObjectCollection moc = null;
				ManagementObject mo;
				PropertyDataCollection pdc = null;

				// get comp system info
				mc = new ManagementClass("Win32_ComputerSystem");
				moc = mc.GetInstances();
				ManagementObjectCollection.ManagementObjectEnumerator enumerator = moc.GetEnumerator();
				enumerator.MoveNext();
				mo = (ManagementObject)enumerator.Current;

				pdc = mo.Properties;
				mi.MachineName = pdc["Name"].Value.ToString();
				mi.ComputerSystemType = pdc["SystemType"].Value.ToString();                    
				mi.ComputerModel = pdc["Model"].Value.ToString();
				mi.ComputerManufacturer = pdc["Manufacturer"].Value.ToString();
			}
			catch 
			{
			}
		}

		public static void GetOperatingSystemInfo(clsMachineInfo mi)
		{
			try 
			{
				// local variables
				ManagementClass mc = null;
				ManagementObjectCollection moc = null;
				ManagementObject mo;
				PropertyDataCollection pdc = null;

				// get operatin system info.
				mc = new ManagementClass("Win32_OperatingSystem");									
				moc = mc.GetInstances();
				ManagementObjectCollection.ManagementObjectEnumerator enumerator = moc.GetEnumerator();
				enumerator.MoveNext();
				mo = (ManagementObject)enumerator.Current;

				pdc = mo.Properties;
				mi.OSName = pdc["Name"].Value.ToString();
				// Keeps the text before the first "|"; if there is none, IndexOf returns -1 and
				// Substring throws, so OSName keeps the full value and every later field is left
				// unset.
				mi.OSName = mi.OSName.Substring(0, mi.OSName.IndexOf(@"|") );
				mi.OSBuild = pdc["BuildNumber"].Value.ToString();
				mi.OSVersion = pdc["Version"].Value.ToString();
				// Unlike the other properties, a null CSDVersion does not throw; the previous
				// value is kept.
				mi.OSServicePackVersion = pdc["CSDVersion"]?.Value?.ToString() ?? mi.OSServicePackVersion;
				mi.OSManufacturer = pdc["Manufacturer"].Value.ToString();
				mi.OSLocale = pdc["Locale"].Value.ToString();
				
				// set operating system locale.
				try
				{
					EnumConverter  e = new EnumConverter(typeof(OSLanguageType));
					// The locale is read as hex, e.g. "0409" gives 1033; on failure the hex string
					// stays.
					int locale = Convert.ToInt32(mi.OSLocale, 16);
					mi.OSLocale = e.ConvertToString(locale);                        
				}
				catch
				{
				}
				
				mi.WindowsDirectory = pdc["WindowsDirectory"].Value.ToString();
				
				string free_phys_mem = pdc["FreePhysicalMemory"].Value.ToString();					
				// WMI reports these in kilobytes, e.g. "8388608" becomes "8,388,608 KB".
				free_phys_mem = InsertComma(free_phys_mem);
				mi.FreePhysicalMemory =  free_phys_mem + " KB";

				string tot_vis_mem = pdc["TotalVisibleMemorySize"].Value.ToString();					
				tot_vis_mem = InsertComma(tot_vis_mem);
				mi.TotalPhysicalMemory = tot_vis_mem + " KB";

				string free_virt_mem = pdc["FreeVirtualMemory"].Value.ToString();					
				free_virt_mem = InsertComma(free_virt_mem);
				mi.FreeVirtualMemory =  free_virt_mem + " KB";

				string tot_virt_mem = pdc["TotalVirtualMemorySize"].Value.ToString();					
				tot_virt_mem = InsertComma(tot_virt_mem);
				mi.TotalVirtualMemory =  tot_virt_mem + " KB";
			}
			catch 
			{
			}
		}

		private static void GetLogicalDisksInfo(clsMachineInfo mi)
		{
			try
			{
				// GetLogicalDiskInfo catches its own failures, so one bad disk does not stop the
				// loop.
				for(int i=0; i<mi.LogicalDisks.Count; i++)
				{
					GetLogicalDiskInfo(mi.LogicalDisks[i]);
                }
			}
			catch 
			{
				
			}
		}
		
		private static void GetDotNetVersions(clsMachineInfo mi)
		{
			try
			{
				string program_files_folder = System.Environment.SystemDirectory.ToString();
				// Cuts the last path segment so the Framework folder is resolved under the Windows
				// directory.
				program_files_folder = program_files_folder.Substring( 0, program_files_folder.LastIndexOf(@"\") );

				program_files_folder += DOT_NET_FOLDER;				
									
				// get the info about .Net
				System.IO.DirectoryInfo df = new System.IO.DirectoryInfo(program_files_folder);
				// If the folder does not exist, this throws and the outer catch also skips the
				// fallback entry below.
				System.IO.DirectoryInfo[] ddf = df.GetDirectories("v*");

				for(int i=0; i<ddf.Length; i++)
				{
					System.IO.DirectoryInfo sdf = ddf[i];
					string tmp = sdf.Name;
					string decp = "";
					int decp_pos = -1;
					string integer_number = "";
					int full_version = -1;
					string decimal_number = "";

					// Worked case: "v4.0.30319" becomes "4.0.30319", integer "4", decp "0.30319",
					// decimal "0", so the version is 4.0 and the folder keeps the full name. A
					// name with no dot is skipped.
					tmp = tmp.Remove(0, 1);					
					decp_pos = tmp.IndexOf(@".");

					if( decp_pos != -1 )
					{
						integer_number = tmp.Substring(0, decp_pos);
						decp = tmp.Substring( decp_pos + 1, tmp.Length - decp_pos - 1 );
						full_version = decp.IndexOf(@".");

						if(full_version != -1)
						{											
							decimal_number = decp.Substring(0, full_version);																					
						}

						try
						{
							DotNetFramework ndf = new DotNetFramework();
                            float DotNetFrameworkVersion;

							// With only one dot, decimal_number stays empty and the text ends with
							// a dot; a parse failure skips just that folder.
							string full_version_number = integer_number + "." + decimal_number;
                            DotNetFrameworkVersion = float.Parse(full_version_number, System.Globalization.CultureInfo.InvariantCulture);

							ndf.DotNetVersion = DotNetFrameworkVersion;
							ndf.Name = "Microsoft .NET Framework version " + full_version_number;
							ndf.Folder = program_files_folder + sdf.Name + @"\";
						
							mi.DotNetVersions.Add(ndf);
						}
						catch
						{
						}
					}
				}

				// Guarantees the list is never left empty once the folder was listed.
				if( ddf.Length == 0 || mi.DotNetVersions.Count == 0 )
				{
					DotNetFramework ndf = new DotNetFramework();

					ndf.DotNetVersion = 0f;
					ndf.Name = NO_DOT_NET;
					ndf.Folder = "Either no valid MS .Net Framework folder exist or "
						+ "user has no read access to Windows SystemDirectory folder.";

					mi.DotNetVersions.Add(ndf);
				}
			}
			catch
			{
			}
		}

		private static void GetApplicationsVersion(clsMachineInfo mi)
		{
			try
			{
				// The directory holding this library's assembly is the one inspected for
				// executables and the version file.
				string working_diretory = typeof(ZALDETIA.AutoloaderLib.Shared.MachineInfoFiller).Assembly.Location;
				working_diretory = System.IO.Path.GetDirectoryName(working_diretory);

				System.IO.DirectoryInfo df = new System.IO.DirectoryInfo(working_diretory);			
				System.IO.FileInfo fi = new System.IO.FileInfo(df.FullName + @"\FENMERO_App.ver");

				// Version file exist
				string v = "";
				if(fi.Exists)
				{
					System.IO.StreamReader sr = new System.IO.StreamReader(fi.FullName);
					// Only the first line is used; an empty file makes ReadLine return null, so
					// the whole method exits with no entries.
					v = sr.ReadLine().Trim();
					sr.Close();																														
				}

				// Determine if this directory is Calnovio
				if( System.IO.File.Exists(df.FullName + @"\Calnovio.exe") )
				{
					// Calnovio.exe adds two entries, Calnovio and Trackpoint, sharing the same
					// version text.
					ApplicationObj ao = new ApplicationObj();
					ao.AppType = ApplicationTypes.Calnovio;
					ao.VersionNumber = v;

					mi.ApplicationsVersion.Add(ao);

					ao = new ApplicationObj();
					ao.AppType = ApplicationTypes.Trackpoint;
					ao.VersionNumber = v;

					mi.ApplicationsVersion.Add(ao);
				}

				// Determine if this directory is Centerpoint
				if( System.IO.File.Exists(df.FullName + @"\ParadigmPlus.exe") )
				{
					ApplicationObj ao = new ApplicationObj();
					ao.AppType = ApplicationTypes.Centerpoint;
					ao.VersionNumber = v;

					mi.ApplicationsVersion.Add(ao);
				}

				// Other
				if( v.Length == 0 || mi.ApplicationsVersion.Count == 0 )
				{
					ApplicationObj ao = new ApplicationObj();
					ao.AppType = ApplicationTypes.Other;
					ao.VersionNumber = "Unknown";

					mi.ApplicationsVersion.Add(ao);
				}
			}
			catch
			{
			}
		}

		private static void  GetLogicalDiskInfo(LogicalDisk ld)
		{
			try
			{
				ManagementPath p = new ManagementPath();
									
				p = ManagementPath.DefaultPath;
				// RootDirectory is used as the Win32_LogicalDisk key, which WMI holds as a device
				// ID such as C:.
				p.RelativePath = "Win32_LogicalDisk='" + ld.RootDirectory + "'";
				ManagementObject mo = new ManagementObject(p);
				// Get loads the instance; an unknown key throws and the disk entry is left
				// unchanged.
				mo.Get();

				ld.LogicalDiskName = mo["Name"].ToString();
				ld.LogicalDiskDescription = mo["Description"].ToString();
				ld.LogicalDiskFileSystem = mo["FileSystem"].ToString();
				ld.LogicalDiskType = mo["DriveType"].ToString();
				// set logical disk type.
                try
                {
                    EnumConverter e = new EnumConverter(typeof(DriveType));
                    ld.LogicalDiskType = e.ConvertToString(int.Parse(ld.LogicalDiskType));                    
                }
                catch
                {
                }
				
				string disk = mo["Size"].ToString();
				// Bytes are divided by 1,024,000, e.g. 500,107,862,016 gives 488386, shown as
				// "488,386 MB". A null Size, as on a drive without media, throws and leaves size
				// and free space unset.
				long d = long.Parse(disk) / 1024000;
				disk = d.ToString();
				disk = InsertComma(disk);
                ld.LogicalDiskSize = disk + " MB";
					
				disk = mo["FreeSpace"].ToString();
				d = long.Parse(disk) / 1024000;
				disk = d.ToString();
				disk = InsertComma(disk);
                ld.LogicalDiskFreeSpace =  disk + " MB";	
			}
			catch
			{
			}
		}

		// this function is used to insert comma in order to make
		// numbers more readable
		private static string InsertComma(string input)
		{
			string new_string = input;
			int pos = INS_COMMA;
			int string_length = input.Length;

			// Commas go in from the right, measured from the original length, so each later insert
			// lies left of the earlier ones: "1234567" becomes "1234,567" and then "1,234,567";
			// three or fewer digits are returned unchanged.
			while(pos < string_length)
			{
                new_string = input.Insert(string_length - pos, @",");
				input = new_string;
				pos = pos + INS_COMMA;
			}
			
			return new_string;
		}
	}

	/// <summary>
	/// Named list type for clsMachine; it adds no members.
	/// </summary>
	public class clsMachineList : List<clsMachine>
	{
	}
}
