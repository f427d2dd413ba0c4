using System;
using System.Windows.Forms;
using System.IO;
using System.ComponentModel;
using System.Management;
using System.Runtime.InteropServices;
using ZALDETIA.Versioning;

namespace ZALDETIA.Authenticate
{ 
	#region MachineInfoFiller
	/// <summary>
	/// Class to implement MachineInfoFiller
	/// </summary>
	public static class MachineInfoFiller
	{
		#region Private Static Data Members
		private const string DOT_NET_FOLDER = "\\Microsoft.NET\\Framework\\";
		/// <summary>
		/// This is the placeholder name used when no framework version can be found.
		/// </summary>
		private const string NO_DOT_NET = "Microsoft .Net Framework folder is corrupted";
		/// <summary>
		/// This is the digit group size used when inserting commas.
		/// </summary>
		private const Int32 INS_COMMA = 3;
		#endregion

		#region Public Static Methods
		/// <summary>
		/// Function to get machine information
		/// </summary>
		/// <param name="mi"></param>
		public static void GetMachineInformation(ZALDETIA.User.clsMachineInfo mi)
		{
			//Get environment information
			GetEnvironmentInfo(mi);
			//Get processor information
			GetProcessorInfo(mi);
			//Get computer system information 
			GetComputerSystemInfo(mi);
			//Get operating system information
			GetOperatingSystemInfo(mi);
			//Get logical disks information
			GetLogicalDisksInfo(mi);
			// Get Dot Net Version
			GetDotNetVersions(mi);
			//Get Client program versions
			GetApplicationsVersion(mi);
		}

		#endregion

		#region Private Static Methods
		/// <summary>
		/// Function to get environment information
		/// </summary>
		/// <param name="mi"></param>
		private static void GetEnvironmentInfo(ZALDETIA.User.clsMachineInfo mi)
		{
			// Any failure here leaves both fields at whatever they held before.
			try
			{
				//Get environment variable
				mi.DotNetVersion =  Environment.Version.ToString();
				mi.EnvVersion = Environment.OSVersion.ToString();
			}
			catch 
			{
			}
		}
		/// <summary>
		/// Function to get processor information
		/// </summary>
		/// <param name="mi"></param>
		private static void GetProcessorInfo(ZALDETIA.User.clsMachineInfo mi)
		{
			// Only the first processor returned by WMI is recorded. Any failure leaves the
			// remaining processor fields unset.
			try
			{
				//Create management class
				ManagementClass mc = new ManagementClass("Win32_Processor");
				//Create management object collection collection
				ManagementObjectCollection moc = mc.GetInstances();
				//Create enumerator
				ManagementObjectCollection.ManagementObjectEnumerator mo_enum = moc.GetEnumerator();
				//Move to the next element
				mo_enum.MoveNext();
				//Get Properties
				PropertyDataCollection pdc = mo_enum.Current.Properties;
				//Store the processor name in the string
				mi.ProcessorName = pdc["Name"].Value.ToString();
				//Store the processor architecture
				mi.ProcessorArchitecture = pdc["Architecture"].Value.ToString();				
				// A failed conversion keeps the raw numeric text stored just above, so the field
				// is never left empty once the read has succeeded.
				try
				{
					//Create a converter
					EnumConverter enumConfilctTypeConverter = new EnumConverter(typeof(ZALDETIA.User.ProcessorArchitectureType));
					//Get architecture
					mi.ProcessorArchitecture = enumConfilctTypeConverter.ConvertToString(Int32.Parse(mi.ProcessorArchitecture));
				}
				catch
				{
				}
				//Store processor family
				mi.ProcessorFamily = pdc["Family"].Value.ToString();
				// As with the architecture, the family number stays as text when it has no enum
				// name.
				try
				{
					//Create converter
					EnumConverter enumConfilctTypeConverter = new EnumConverter(typeof(ZALDETIA.User.ProcessorFamilyType));
					//Get family
					mi.ProcessorFamily = enumConfilctTypeConverter.ConvertToString(Int32.Parse(mi.ProcessorFamily));
				}
				catch
				{
				}
				//Store manufacturer
				mi.ProcessorManufacturer = pdc["Manufacturer"].Value.ToString();
				//Store the maximum clock speed
				string max = pdc["MaxClockSpeed"].Value.ToString();
				//insert comma
				max = InsertComma(max);
				//Store max clockspeed in mb
				mi.ProcessorMaxClockSpeed = "~" + max + " MHz";

			}
			catch
			{
			}
		}
		/// <summary>
		/// Function to get computer system information
		/// </summary>
		/// <param name="mi"></param>
		public static void GetComputerSystemInfo(ZALDETIA.User.clsMachineInfo mi)
		{
			// Only the first instance is read. The first missing property stops the rest from
			// being filled in.
			try
			{
				//Create a management class
				ManagementClass mc = new ManagementClass("Win32_ComputerSystem");
				//Create collection able to enumerate
				ManagementObjectCollection moc = mc.GetInstances();
				//Create enumerator
				ManagementObjectCollection.ManagementObjectEnumerator mo_enum = moc.GetEnumerator();
				//Move to the next element
				mo_enum.MoveNext();
				//Get the properties collection
				PropertyDataCollection pdc = mo_enum.Current.Properties;				
				//Store the computer name
				mi.MachineName = pdc["Name"].Value.ToString();				
				//Store the type of the computer
				mi.ComputerSystemType = pdc["SystemType"].Value.ToString();
				//Store the computer model
				mi.ComputerModel = pdc["Model"].Value.ToString();
				//Store the computer manufacturear
				mi.ComputerManufacturer = pdc["Manufacturer"].Value.ToString();					
			}
			catch
			{
			}
		}		
		/// <summary>
		/// Function to get operating system information
		/// </summary>
		/// <param name="mi"></param>
		public static void GetOperatingSystemInfo(ZALDETIA.User.clsMachineInfo mi)
		{
			// Substring with IndexOf("|") throws if the name has no "|". The outer catch then
			// leaves every later OS field, memory included, unfilled.
			try
			{
				//Create management class
				ManagementClass mc = new ManagementClass("Win32_OperatingSystem");
				//Create collection able to enumerate
				ManagementObjectCollection moc = mc.GetInstances();
				//Create enumerator
				ManagementObjectCollection.ManagementObjectEnumerator mo_enum = moc.GetEnumerator();
				//Move to the next element
				mo_enum.MoveNext();
				//Get the properties
				PropertyDataCollection pdc = mo_enum.Current.Properties;
				//Store the OS Name
				mi.OSName = pdc["Name"].Value.ToString();
				//Remove path information from the OS Name
				mi.OSName = mi.OSName.Substring(0, mi.OSName.IndexOf("|"));
				//Store the OS build number
				mi.OSBuild = pdc["BuildNumber"].Value.ToString();
				//Stor the build version
				mi.OSVersion = pdc["Version"].Value.ToString();
				//Store the OS service pack information
				mi.OSServicePackVersion = pdc["CSDVersion"]?.Value?.ToString() ?? mi.OSServicePackVersion;
				//Store the OS manufacturer
				mi.OSManufacturer = pdc["Manufacturer"].Value.ToString();
				//Store the OS local
				mi.OSLocale = pdc["Locale"].Value.ToString(); 
				// The locale is read as hexadecimal text, for example "0409" becomes 1033, before
				// it is mapped to a language name.
				try
				{
					//Create converter
					EnumConverter enumConfilctTypeConverter = new EnumConverter(typeof(ZALDETIA.User.OSLanguageType));
					//Convert hex number to decimal
					int languageid = Convert.ToInt32(mi.OSLocale,16);
					//Get the language
					mi.OSLocale = enumConfilctTypeConverter.ConvertToString(languageid);
				}
				catch
				{
				}
				//Store the windows directory location
				mi.WindowsDirectory = pdc["WindowsDirectory"].Value.ToString();
				//Store the free physical memory
				string data = pdc["FreePhysicalMemory"].Value.ToString();
				//Insert comma
				data = InsertComma(data);
				//Store the free physical memory
				mi.FreePhysicalMemory = data + " KB";
				//Store the total physical memory
				data = pdc["TotalVisibleMemorySize"].Value.ToString();
				//Insert comma
				data = InsertComma(data);
				//Store the total physical memory
				mi.TotalPhysicalMemory = data + " KB";
				//Store the free virutal memory
				data = pdc["FreeVirtualMemory"].Value.ToString();
				//Insert comma
				data = InsertComma(data);
				//Store the free virtual memory
				mi.FreeVirtualMemory = data + " KB";
				//Store the total virtual memory
				data = pdc["TotalVirtualMemorySize"].Value.ToString();
				//Insert comma
				data = InsertComma(data);
				//Store the total virtual memory
				mi.TotalVirtualMemory = data + " KB";
			}
			catch
			{
			}
		}
		/// <summary>
		/// Function to get logical disk informations
		/// </summary>
		/// <param name="mi"></param>
		private static void GetLogicalDisksInfo(ZALDETIA.User.clsMachineInfo mi)
		{
			try
			{
				// Only the disks already in mi.LogicalDisks are filled in; none are discovered
				// here. A disk that fails is skipped inside GetLogicalDiskInfo, so the loop keeps
				// going.
				for(int ii = 0; ii < mi.LogicalDisks.Count; ii++)
				{
					GetLogicalDiskInfo(mi.LogicalDisks[ii]);
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Function to read the version of .Net framework installed on the client machine
		/// </summary>
		/// <param name="mi"></param>
		private static void GetDotNetVersions(ZALDETIA.User.clsMachineInfo mi)
		{			
			try
			{
				// Get the directory of the .NET Framework folder
				string dNetFolder = Environment.SystemDirectory.ToString();
				// The parent of the system directory is taken to be the Windows folder. The
				// framework folder is expected beside it, as in
				// C:\Windows\Microsoft.NET\Framework\.
				dNetFolder = dNetFolder.Substring(0, dNetFolder.LastIndexOf("\\"));
				dNetFolder += DOT_NET_FOLDER;

				DirectoryInfo directoryInfo = new DirectoryInfo(dNetFolder);

				// Get a list of directories that are likely a .NET Framework version folder
				DirectoryInfo[] dNetVersionFolders = directoryInfo.GetDirectories("v*");

				for (int ii = 0; ii < dNetVersionFolders.Length; ii++)
				{
					DirectoryInfo dirInfo = dNetVersionFolders[ii];
					string versionString = dirInfo.Name;
					string minorVersion = "";
					int dotIndex = -1;
					string majorVersion = "";
					int minorIndex = -1;
					string buildVersion = "";

					// Remove the "v" from the string
					versionString = versionString.Remove(0, 1);
					// Find the first ".". Use this to find the major version.
					dotIndex = versionString.IndexOf(".");
					if (dotIndex != -1)
					{
						majorVersion = versionString.Substring(0, dotIndex);
						// Remove the major version
						minorVersion = versionString.Substring(dotIndex + 1, versionString.Length - dotIndex - 1);
						// Find the second dot, use this to find the minor version
						minorIndex = minorVersion.IndexOf(".");
						// A folder name with a single dot, such as "v4.0", leaves buildVersion
						// empty. The text "4." then parses to 4.
						if (minorIndex != -1)
						{
							buildVersion = minorVersion.Substring(0, minorIndex);
						}

						try
						{
							// Generate the .NET version number used to sort the installed versions
							string versionString2 = majorVersion + "." + buildVersion;
							// The build part is placed after the dot, so "v2.0.50727" yields
							// "2.50727". The value is a float under the invariant culture, so a
							// comma-decimal locale cannot change how it parses.
							float versionNumber = float.Parse(versionString2, System.Globalization.CultureInfo.InvariantCulture);
							
							ZALDETIA.User.DotNetFramework dotNetFramework = new ZALDETIA.User.DotNetFramework();
							// Store the version number as float
							dotNetFramework.DotNetVersion = versionNumber;
							// Store the version type in string
							dotNetFramework.Name = "Microsoft .NET Framework version " + versionString2;
							// Store the folder where it is installed
							dotNetFramework.Folder = dNetFolder + dirInfo.Name + "\\";

							// Add the .NET Framework to the list of installed .NET Frameworks
							mi.DotNetVersions.Add(dotNetFramework);
						}
						catch
						{
							// There is a problem parsing the version number, do not add the version to the list
						}
					}
				}

				// If no version folder parsed, a placeholder with version 0 is added, so the list
				// is never left empty once this point is reached. If the folder cannot be read at
				// all, the outer catch skips this and nothing is added.
				if (dNetVersionFolders.Length == 0 || mi.DotNetVersions.Count == 0)
				{
					ZALDETIA.User.DotNetFramework dotNetFramework = new ZALDETIA.User.DotNetFramework
					{
						DotNetVersion = 0,
						Name = NO_DOT_NET,
						Folder = "Either no valid MS .Net Framework folder exist or user has no read access to Windows SystemDirectory folder."
					};

					mi.DotNetVersions.Add(dotNetFramework);
				}					
			}
			catch
			{
			}

		}

		/// <summary>
		/// Gets the versions of the desktop applications installed in the folder that holds this
		/// assembly.
		/// </summary>
		private static void GetApplicationsVersion(ZALDETIA.User.clsMachineInfo mi)
		{
			try
			{
				// Get the directory where the current assembly is located
				string executableDirectory = typeof(MachineInfoFiller).Assembly.Location;
				// This cuts the assembly file name off its path to get the folder the executable
				// runs from.
				executableDirectory = executableDirectory.Substring(0, executableDirectory.LastIndexOf("\\"));

				DirectoryInfo directoryInfo = new DirectoryInfo(executableDirectory);

				// Read the version number from FENMERO_App.ver file
				string versionNumber = ApplicationVersioning.ReadVersionFile(directoryInfo.FullName, "FENMERO_App.ver");

				// If Calnovio.exe exist on the current folder it is Uvm and ManagerPro application
				if (File.Exists(directoryInfo.FullName + "\\Calnovio.exe"))
				{
					ZALDETIA.User.ApplicationObj app = new ZALDETIA.User.ApplicationObj
					{
						AppType = ZALDETIA.User.ApplicationTypes.WestUVM,
						VersionNumber = versionNumber
					};

					mi.ApplicationsVersion.Add(app);

					ZALDETIA.User.ApplicationObj managerProApp = new ZALDETIA.User.ApplicationObj
					{
						AppType = ZALDETIA.User.ApplicationTypes.ManagerPro,
						VersionNumber = versionNumber
					};

					mi.ApplicationsVersion.Add(managerProApp);
				}

				// If ParadigmPlus.exe exist on the current folder it is Paradigm application
				if (File.Exists(directoryInfo.FullName + "\\ParadigmPlus.exe"))
				{
					ZALDETIA.User.ApplicationObj app = new ZALDETIA.User.ApplicationObj
					{
						AppType = ZALDETIA.User.ApplicationTypes.Paradigm,
						VersionNumber = versionNumber
					};

					mi.ApplicationsVersion.Add(app);
				}


				// An Unknown entry is added when no executable was found or the version file gave
				// nothing. If only the version is missing, it is added alongside the entries
				// already listed.
				if (String.IsNullOrEmpty(versionNumber) || mi.ApplicationsVersion.Count == 0)
				{
					ZALDETIA.User.ApplicationObj appObj = new ZALDETIA.User.ApplicationObj
					{
						AppType = ZALDETIA.User.ApplicationTypes.Unknown,
						VersionNumber = "Unknown"
					};

					mi.ApplicationsVersion.Add(appObj);
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Function to get a single logic disk information given the logical disk
		/// </summary>
		/// <param name="ld"></param>
		private static void GetLogicalDiskInfo(ZALDETIA.User.LogicalDisk ld)
		{
			try
			{
				//initialize the variables
				ManagementPath mpPath = new ManagementPath();
				//Get the current path
				ManagementPath currentPath = ManagementPath.DefaultPath;
				//Set the path of the current path
				currentPath.RelativePath = "Win32_LogicalDisk='" + ld.RootDirectory + "'";
				//Wrap the current path into the management object
				ManagementObject mo = new ManagementObject(currentPath);
				//Get the object
				mo.Get();
				//Store the logical disk name
				ld.LogicalDiskName = mo["Name"].ToString();
				//Store the description of the logical disk
				ld.LogicalDiskDescription = mo["Description"].ToString();
				//Store the file system
				ld.LogicalDiskFileSystem = mo["FileSystem"].ToString();
				//Store the type
				ld.LogicalDiskType = mo["DriveType"].ToString();
				// When the drive type number has no matching enum name, the number text from WMI
				// stays in the field.
				try
				{
					//Create the converter object
					EnumConverter enumConfilctTypeConverter = new EnumConverter(typeof(ZALDETIA.User.DriveType));
					//Convert the values from name to the values
					ld.LogicalDiskType = enumConfilctTypeConverter.ConvertToString(Int32.Parse(ld.LogicalDiskType));
				}
				catch
				{
				}
				//Convert the disk size into megabytes
				string data = mo["Size"].ToString();
				long bytesize = Int64.Parse(data);
				// Dividing by 1024000 mixes the binary and decimal units, so the result is only
				// roughly megabytes. Example: 2048000000 bytes gives 2000 "MB".
				bytesize = bytesize / 1024000;
				//Pad the convert into nice string
				data = bytesize.ToString();
				//Insert comma
				data = InsertComma(data);
				//Store the size of the logical disk
				ld.LogicalDiskSize = data + " MB";
				//Convert the free space into megabytes
				data = mo["FreeSpace"].ToString();
				bytesize = Int64.Parse(data);
				bytesize = bytesize / 1024000;
				//Pad the convert into nice string
				data = bytesize.ToString();
				//Insert comma
				data = InsertComma(data);
				//Store the free space of the logical disk
				ld.LogicalDiskFreeSpace = data + " MB";
				
			}
			catch
			{
			}
		}
		#endregion

		#region Utility Static Methods
		/// <summary>
		/// Function to insert a comma every three digits,
		/// counting from the end of the input string
		/// </summary>
		/// <param name="input"></param>
		/// <returns></returns>
		private static string InsertComma(string input)
		{
			//Initialize string
			string pad = input;
			//Insert comma every 3 positions backwards
			for(int ii = input.Length, jj = INS_COMMA; jj < ii; jj += INS_COMMA)
			{
				// Inserting at ii - jj, counted from the original length, keeps earlier positions
				// valid because each comma goes to the left of the previous one. Example:
				// "1234567" becomes "1234,567" and then "1,234,567".
				pad = input.Insert(ii - jj, ",");
				input = pad;
			}
			return pad;
		}		
		#endregion
	}
	#endregion
}
