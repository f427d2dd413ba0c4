using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Serialization;
using System.Globalization;
using System.Windows;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Security;


namespace ZALDETIA.ApplicationConfiguration
{
	public partial class clsApplicationConfiguration : ILoginConfiguration
	{
		#region General Application  Strings
		/// <summary>
		/// Turns delimited configuration text into integers, keeping their order and any
		/// duplicates. Entries that do not parse are skipped without error, so "1, x,3,3" gives [1,
		/// 3, 3].
		/// </summary>
		private static List<int> GetIntListFromDelimitedString(string Input, string delimiter)
		{
			List<int> ints = new List<int>();
			List<string> strings = GetListFromDelimitedString(Input, delimiter);
			int value;
			foreach(string s in strings)
			{
				// int.TryParse uses the current culture and rejects values outside the Int32
				// range. Such entries vanish silently rather than failing the load.
				if(int.TryParse(s, out value))
				{
					ints.Add(value);
				}
			}
			return ints;
		} // GetIntListFromDelimitedString function

		/// <summary>
		/// Splits configuration text and trims each entry. A null Input or delimiter throws a
		/// NullReferenceException, so callers must pass at least an empty string.
		/// </summary>
		private static List<string> GetListFromDelimitedString(string Input, string delimiter)
		{
			List<string> s = new List<string>();
			// Each character of the delimiter is its own separator, not a whole token. ";," splits
			// on either character, so "a;b,c" gives three entries.
			char[] delimiters = delimiter.ToCharArray();

			// Empty pieces are removed before trimming, so a whitespace-only piece such as the one
			// in "a; ;b" survives as an empty string. It reaches the integer parser, which then
			// drops it.
			foreach(string x in Input.Split(delimiters, StringSplitOptions.RemoveEmptyEntries))
			{
				s.Add(x.Trim());
			}
			return s;
		} // GetListFromDelimitedString function

        /// <summary>
        /// Given a delimited input string and enum type as type T, return a hashset<T> of the enum options.
        /// This is used, for example, to turn a delimited string from configuration and turn them into
        /// options from an enum type.
        /// </summary>
        /// <typeparam name="T">The enum type in which to convert the input to.</typeparam>
        /// <param name="Input">The input delimited string</param>
        /// <param name="Delimiter">The delimiter to expect</param>
        /// <returns>A HashSet<typeparamref name="T"/></returns>
        public static HashSet<T> GetEnumHashSetFromDelimitedString<T>(string Input, string Delimiter)
            where T : struct, IComparable, IFormattable, IConvertible
        {
            // The enum constraint cannot be written in the where clause on this framework, so it
            // is checked at run time; a non-enum struct such as int throws here before any
            // parsing.
            if(!typeof(T).IsEnum)
            {
                throw new ArgumentException("GetEnumHashSetFromDelimitedString only works on enums");
            }
            
            HashSet<T> hs = new HashSet<T>();
            
            string[] delim = Input.Split(Delimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
            // Only declared member names count, matched without regard to case. This also keeps
            // numeric text such as "2" out, which Enum.Parse would otherwise accept and turn into
            // a value even when no member is declared for it.
            HashSet<string> enumNames = new HashSet<string>(Enum.GetNames(typeof(T)), StringComparer.OrdinalIgnoreCase);
            
            foreach(string name in delim)
            {
                string trimmedName = name.Trim();
                // Unknown or misspelled names are dropped silently, so a typo in configuration
                // just leaves that option off. For example, with members Red and Blue, the input
                // "Red; blue ,Purple" and delimiter ";," gives {Red, Blue}.
                if(enumNames.Contains(trimmedName))
                {
                    //we don't need to care about cases.
                    hs.Add((T)Enum.Parse(typeof(T), trimmedName, ignoreCase:true));
                }
            }

            // Repeated names collapse into one entry because the result is a set. Empty or
            // delimiter-only input returns an empty set, not null.
            return hs;
        }

		/// <summary>
		/// Gets the property that this object was initialized with.
		/// </summary>
		public string OverridePath { get; private set; }

		/// <summary>
		/// Sets the license configs for features based on if the features are enabled in the license. Sets the internal properties for EnableWFQ as well as anyrelated features SIR
		/// as well as any other features in the future.
		/// </summary>
		/// <param name="alLicenseIDs">Array of license ID's from the license.</param>
		/// <param name="userContext">Contains an UserContexts ENUM.</param>
		public void SetLicenseConfigs(clsNameValueList alLicenseIDs, UserContexts userContext)
		{
			// set the local licensed module values to true
			m_bWFQLicensed = true;
			// Both modules start as licensed and are only switched off below. Any module not
			// handled in the switch is never turned off here.
			m_bSIRLicensed = true;
			
			// loop through all enum types of ZALDETIA.CommonLibrary.LicensedModules
			foreach(LicensedModules e in Enum.GetValues(typeof(LicensedModules)))
			{
				// if the license does not contain the enum license id and we are running a single user  or a support session (ie, not out backend database handyman)
				if((alLicenseIDs[e.ToString()] == null) && (userContext == UserContexts.NotApplicable))
				{
					// set the matching local module to false
					switch (e)
					{
						// A module is turned off only when its ID is missing from the license and
						// the context is UserContexts.NotApplicable. In every other context both
						// flags stay true whatever the license holds.
						case LicensedModules.InstallationServiceResourceScheduling:
							m_bSIRLicensed = false;
							break;
						// This flag alone does not enable WFQ. EnableWFQ also needs the configured
						// m_bEnableWFQ, so clearing either one turns the feature off.
						case LicensedModules.WorkflowQueue:
							m_bWFQLicensed = false;
							break;
					}
				}
			}
		}

		#endregion General Application  Strings

		#region Methods

        /// <summary>
        /// Overlays settings from encrypted files in the culture's folder. If the folder or its
        /// files are missing, nothing is changed and the settings already loaded stay in force.
        /// </summary>
        public void LoadLocalizedConfiguration(string culture)
        {
			// This path is relative, so it resolves against the process's current working
			// directory, not the assembly folder. For culture "en-US" it looks in
			// Localizations\en-US under that directory.
			DirectoryInfo qoConfigDir = new DirectoryInfo(@"Localizations\" + culture);
			// This application name is passed to Encryption.GetOrderedConfigFiles together with
			// the ".config.enc" suffix when the files to load are chosen.
			string sAppName = "Paradigm";
			if(qoConfigDir.Exists)
			{
				Dictionary<string, string> configurationDictionary = new Dictionary<string, string>();
				Dictionary<string, string> settingsFields = new Dictionary<string, string>();

				//config files
				FileInfo[] qoConfigFiles = qoConfigDir.GetFiles("*.config.enc");
				// Only files ending in .config.enc are considered. A plain .config file in the
				// folder is ignored.
				if(qoConfigFiles.Length > 0)
				{
					List<FileInfo> qoConfigFilesToLoad = Encryption.GetOrderedConfigFiles
						(qoConfigFiles, sAppName, ".config.enc", true);
					// The helper can return no files even when the folder has matches. In that
					// case LoadConfiguration is not called at all.
					if(qoConfigFilesToLoad.Count > 0)
					{
						Encryption sEncEditor = new Encryption();
						// Both dictionaries are made and filled by the decrypting reader.
						// An empty list is passed as the second argument.
						sEncEditor.DecryptAndUpdateIPWithXmlTextReader
							(qoConfigFilesToLoad, new List<FileInfo>(), out configurationDictionary, out settingsFields);
						// Runs only after at least one localized file has been read, so a culture
						// without files never resets existing values.
						LoadConfiguration(configurationDictionary, settingsFields);
					}
				}
			}
        }


        #endregion Methods

        #region EDI Import Configs
        /// <summary>
        /// Loads the setup-charge rules once and caches them. Every call after the first returns
        /// the result of Clone on the cached list.
        /// </summary>
        public SetupChargeRuleList GetSetupChargeRules()
		{
			#region Legacy
			// Originally, we only needed to retrieve the Setup Charge rules for the Domestic units
			// so a hardcoded file location/enum specification was appropriate. Increasing flexibility
			// dropped the name part of the file, allowing the expansion of this functionality to 
			// anything that uses the universal setup charging functionality. To note, pre-existing Setup Charge
			// rule files will need to be renamed to match the new syntax
			#endregion Legacy

			//first check to see if the charge rules have been created
			//if not create the rules from the xml config file
			if(m_oSetupChargeRules == null)
			{
				// The folder is chosen in this order: OverridePath first, then DebugAppPath, then
				// the folder of the executing assembly. A non-empty OverridePath always wins, even
				// if the file is not there.
				string sFolderPath;
				
				if(!string.IsNullOrEmpty(this.OverridePath))
				{
					sFolderPath = this.OverridePath;
				}

				else if(!string.IsNullOrEmpty(this.DebugAppPath))
				{
					sFolderPath = this.DebugAppPath;
				}

				else
				{
					// Location is the file path of this assembly, so its folder is the one holding
					// this DLL. That is not necessarily the current working directory used for
					// localizations.
					sFolderPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
				}

				// The list starts empty, so a missing or empty file still yields a usable, empty
				// rule set rather than null.
				SetupChargeRuleList oRules = new SetupChargeRuleList();

				// The file name is fixed and carries no product prefix. Rule files with any other
				// name are not picked up.
				string sSetupChargesFileName = "SetupChargesRules.xml.enc";
				string sChargeFilePath = Path.Combine(sFolderPath, sSetupChargesFileName);

				// If the file is absent, the empty list is still cached below. A file added later
				// is not read until this instance's cache is gone.
				if(File.Exists(sChargeFilePath))
				{
					// Decrypt receives the full path. Its exceptions are not caught here, so an
					// unreadable file fails the call and nothing is cached.
					string sXML = new Encryption().Decrypt(sChargeFilePath);

					// Empty decrypted text leaves the rule list empty instead of passing it to
					// LoadSerialization.
					if(!string.IsNullOrEmpty(sXML))
					{
						oRules.LoadSerialization(sXML);
					}
				}

				// The list is cached whether or not any rules loaded, so the file is read at most
				// once per instance.
				m_oSetupChargeRules = oRules;
			}

			// The cached list is only handed out through Clone. Keep it that way if callers may
			// change what they receive.
			return m_oSetupChargeRules.Clone();
		}

        //Below are for the Universal EDI Parser DLL, but are in this location for now due to configuration size and manageabilty.

        /// <summary>
        /// Assembly Location for the EDI Import parser   
        /// </summary>
        public string EDIPKTestingParserAssembly { get; private set; }

        /// <summary>
        /// Assembly path for the EDI Parser assembly
        /// </summary>
        public string EDIPKTestingParserAssemblyPath { get; private set; }

        /// <summary>
        /// EDI Import Parser class
        /// </summary>
        public string EDIPKTestingParserClass { get; private set; }

        /// <summary>
        /// Derived: A flag to indicate whether Pk testing Edi import is enabled.
        /// </summary>
        public bool EnableEDIPKTestingImporting
        {
            get
            {
                // Both the assembly and the class name must be set for the importer to be on. The
                // assembly path is not checked, so an empty path still counts as enabled.
                return !string.IsNullOrEmpty(this.EDIPKTestingParserAssembly)
                    && 
                    !string.IsNullOrEmpty(this.EDIPKTestingParserClass);
            }
        }
        #endregion

        /// <summary>
        /// The patterns that should be treated as a retriable exception when communicating
        /// with SQL Server. See <seealso cref="SqlRobustConnection"/> implementation for details.
        /// </summary>
        public bool SqlRetryAllExceptions { get; private set; }
        /// <summary>
        /// The number of times to retry a database operation in the case of communication with SQL Server. See
        /// <seealso cref="SqlRobustConnection"/> implementation for details.
        /// </summary>
        public int SqlRetryCount { get; private set; }
        /// <summary>
        /// Whether to use chaos mode in communicating with SQL Server. Typically this should be false
        /// and only be turned on by developers in testing scenarios. See <seealso cref="SqlRobustConnection"/> 
        /// implementation for details.
        /// </summary>
        public bool SqlRetryEnableChaos { get; private set; }
        /// <summary>
        /// The rate of chaos mode failure. See <seealso cref="SqlRobustConnection"/> implementation for details.
        /// </summary>
        public double SqlRetryChaosRate { get; private set; }
        /// <summary>
        /// Whether chaos mode only fails once. See <seealso cref="SqlRobustConnection"/> implementation for details.
        /// </summary>
        public bool SqlRetryChaosFailAtMostOnce { get; private set; }

        /// <summary>
        /// Define whether the interface should use Client Branding (if supported). defaulted to true;
        /// </summary>
        public bool UseApplicationBranding { get; private set; }

        /// <summary>
        /// Define the prefix to be used when UseApplicationBranding is true
        /// </summary>
        public string ApplicationBrandingPrefix { get; private set; }

        /// <summary>
        /// Indicates whether the FENMERO Database Schema should be used (true) or the non-FENMERO schema (false)
        /// </summary>
        [Obsolete("Schema 1 is no longer used. Use ZALDETIA.CommonLibrary.DatabaseVersions.IsFENMEROSchema to determine if Calnovio is present.", true)]
        public bool UseFENMEROSchema {get{return true;}} // Property has been deprecated.

		/// <summary>
		/// The value has a private setter, so it can only be set inside this class.
		/// </summary>
		public bool SwitchToLatestDBSchemaVersion {get;private set;}

		#region Record Management

		

		/// <summary>
		/// returns the alternating row color specified in the configuration settings.
		/// </summary>
		public Color AlternateRowColor
		{
			get
			{
				return m_AlternateRowColor;
			}
		}

		/// <summary>
		/// returns the verification line color specified in the configuration settings.
		/// </summary>
		public Color VerificationLineColor
		{
			get
			{
				return m_VerificationLineColor;
			}
		}

		#endregion Record Management

		#region Quote Management


		/// <summary>
		/// This configuration setting indicates whether the hashcode auditing is enabled in this application.
		/// </summary>
		public bool EnableHashCodeAudit
		{
			get
			{
				return m_bEnableHashCodeAudit;
			}
		}

		public bool StorePONumberONSave
		{
			get
			{
				return m_bStorePONumberOnSave;
			}
		}

		public bool PKCacheEnabled
		{
			get
			{
				return m_bPKCacheEnabled;
			}
		}

		#endregion Quote Management

		#region Order Management
		/// <summary>
		/// determines if checkbox is displayed allowing users to save backordered lines pass stock line list  on save of order.
		/// False - user control display so we can keep existing behavior
		/// </summary>
		public bool DisableReSaveOrderHeldQuote
		{
			get
			{
				return m_bDisableReSaveOrderHeldQuote;
			}
		}
		#endregion Order Management

		#region Generic LaunchButtons


		/// <summary>
		/// Returns the ExternalAppLaunchOption1 path, to be used with Generic LaunchButtons.
		/// </summary>
		public string ExternalAppLaunchPath1
		{
			get
			{
				return m_sExternalAppLaunchPath1;
			}
		}

		/// <summary>
		/// Returns the ExternalAppLaunchOption1 caption, to be used with Generic LaunchButtons.
		/// </summary>
		public string ExternalAppLaunchButtonCaption1
		{
			get
			{
				return m_sExternalAppLaunchButtonCaption1;
			}
		}

		/// <summary>
		/// Returns the ExternalAppLaunchOption1 icon path, to be used with Generic LaunchButtons.
		/// </summary>
		public string ExternalAppLaunchIconPath1
		{
			get
			{
				return m_sExternalAppLaunchIconPath1;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app, to be used with Generic LaunchButtons.
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch1Parameter1
		{
			get
			{
				return m_eExternalAppLaunch1Parameter1;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch1Parameter2
		{
			get
			{
				return m_eExternalAppLaunch1Parameter2;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch1Parameter3
		{
			get
			{
				return m_eExternalAppLaunch1Parameter3;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch1Parameter4
		{
			get
			{
				return m_eExternalAppLaunch1Parameter4;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch1Parameter5
		{
			get
			{
				return m_eExternalAppLaunch1Parameter5;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch1Parameter6
		{
			get
			{
				return m_eExternalAppLaunch1Parameter6;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch1Parameter7
		{
			get
			{
				return m_eExternalAppLaunch1Parameter7;
			}
		}

		/// <summary>
		/// Returns the ExternalAppLaunchOption2 path, to be used with Generic LaunchButtons.
		/// </summary>
		public string ExternalAppLaunchPath2
		{
			get
			{
				return m_sExternalAppLaunchPath2;
			}
		}

		/// <summary>
		/// Returns the ExternalAppLaunchOption2 caption, to be used with Generic LaunchButtons.
		/// </summary>
		public string ExternalAppLaunchButtonCaption2
		{
			get
			{
				return m_sExternalAppLaunchButtonCaption2;
			}
		}

		/// <summary>
		/// Returns the ExternalAppLaunchOption2 icon path, to be used with Generic LaunchButtons.
		/// </summary>
		public string ExternalAppLaunchIconPath2
		{
			get
			{
				return m_sExternalAppLaunchIconPath2;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app, to be used with Generic LaunchButtons.
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch2Parameter1
		{
			get
			{
				return m_eExternalAppLaunch2Parameter1;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch2Parameter2
		{
			get
			{
				return m_eExternalAppLaunch2Parameter2;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch2Parameter3
		{
			get
			{
				return m_eExternalAppLaunch2Parameter3;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch2Parameter4
		{
			get
			{
				return m_eExternalAppLaunch2Parameter4;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch2Parameter5
		{
			get
			{
				return m_eExternalAppLaunch2Parameter5;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch2Parameter6
		{
			get
			{
				return m_eExternalAppLaunch2Parameter6;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch2Parameter7
		{
			get
			{
				return m_eExternalAppLaunch2Parameter7;
			}
		}

		/// <summary>
		/// Returns the ExternalAppLaunchOption3 path, to be used with Generic LaunchButtons.
		/// </summary>
		public string ExternalAppLaunchPath3
		{
			get
			{
				return m_sExternalAppLaunchPath3;
			}
		}

		/// <summary>
		/// Returns the ExternalAppLaunchOption3 caption, to be used with Generic LaunchButtons.
		/// </summary>
		public string ExternalAppLaunchButtonCaption3
		{
			get
			{
				return m_sExternalAppLaunchButtonCaption3;
			}
		}

		/// <summary>
		/// Returns the ExternalAppLaunchOption3 icon path, to be used with Generic LaunchButtons.
		/// </summary>
		public string ExternalAppLaunchIconPath3
		{
			get
			{
				return m_sExternalAppLaunchIconPath3;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app, to be used with Generic LaunchButtons.
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch3Parameter1
		{
			get
			{
				return m_eExternalAppLaunch3Parameter1;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch3Parameter2
		{
			get
			{
				return m_eExternalAppLaunch3Parameter2;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch3Parameter3
		{
			get
			{
				return m_eExternalAppLaunch3Parameter3;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch3Parameter4
		{
			get
			{
				return m_eExternalAppLaunch3Parameter4;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch3Parameter5
		{
			get
			{
				return m_eExternalAppLaunch3Parameter5;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch3Parameter6
		{
			get
			{
				return m_eExternalAppLaunch3Parameter6;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter ExternalAppLaunch3Parameter7
		{
			get
			{
				return m_eExternalAppLaunch3Parameter7;
			}
		}

		/// <summary>
		/// The list is exposed as IReadOnlyList, so callers cannot add or remove entries through
		/// this property.
		/// </summary>
		public IReadOnlyList<string> ExternalAppLaunch1Parameters { get { return m_oExternalAppLaunch1Parameters; } }

		#endregion Generic LaunchButtons

		#region Special Orders LaunchButtons


		/// <summary>
		/// Returns the external path as defined in SpecialOrderExternalAppLaunchOption1.
		/// </summary>
		public string SpecialOrderExternalAppLaunchPath1
		{
			get
			{
				return m_sSpecialOrderExternalAppLaunchPath1;
			}
		}

		/// <summary>
		/// Returns the external path caption as defined in SpecialOrderExternalAppLaunchOption1.
		/// </summary>
		public string SpecialOrderExternalAppLaunchButtonCaption1
		{
			get
			{
				return m_sSpecialOrderExternalAppLaunchButtonCaption1;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch1Parameter1
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch1Parameter1;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch1Parameter2
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch1Parameter2;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch1Parameter3
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch1Parameter3;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch1Parameter4
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch1Parameter4;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch1Parameter5
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch1Parameter5;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch1Parameter6
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch1Parameter6;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch1Parameter7
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch1Parameter7;
			}
		}

		/// <summary>
		/// Returns the external app path as defined in SpecialOrderExternalAppLaunchOption2.
		/// </summary>
		public string SpecialOrderExternalAppLaunchPath2
		{
			get
			{
				return m_sSpecialOrderExternalAppLaunchPath2;
			}
		}

		/// <summary>
		/// Returns the external app path caption as defined in SpecialOrderExternalAppLaunchOption2.
		/// </summary>
		public string SpecialOrderExternalAppLaunchButtonCaption2
		{
			get
			{
				return m_sSpecialOrderExternalAppLaunchButtonCaption2;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch2Parameter1
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch2Parameter1;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch2Parameter2
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch2Parameter2;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch2Parameter3
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch2Parameter3;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch2Parameter4
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch2Parameter4;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch2Parameter5
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch2Parameter5;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch2Parameter6
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch2Parameter6;
			}
		}

		/// <summary>
		/// Gets the paramater passed from the base app .
		/// </summary>
		public ExternalAppLaunchParameter SpecialOrderExternalAppLaunch2Parameter7
		{
			get
			{
				return m_eSpecialOrderExternalAppLaunch2Parameter7;
			}
		}
		#endregion Special Orders LaunchButtons

		#region Line Management

		/// <summary>
		/// Returns the CultureInfo that this application should use.
		/// </summary>
		public CultureInfo ApplicationCulture { get; private set; }

		/// <summary>
		/// Used to indicate whether PBS/FTB functionality is enabled. False by default.
		/// </summary>
		public bool EnablePriceBooks
		{
			get
			{
				return m_bEnablePriceBooks;
			}
		}

		/// <summary>
		/// Used to indicate whether FTB functionality is enabled. False by default.
		/// </summary>
		public bool AllowPriceBookSelection
		{
			get
			{
				return m_bAllowPriceBookSelection;
			}
		}

		/// <summary>
		/// Returns the price book ID that should be used as teh default selection.
		/// </summary>
		public int DefaultPriceBookID
		{
			get
			{
				return m_iDefaultPriceBookID;
			}
		}

		/// <summary>
		/// Returns True if the Price Book component is required prior to adding a new line item, false otherwise.
		/// </summary>
		public bool RequirePriceBookBeforeNewLine
		{
			get
			{
				return m_RequirePriceBookBeforeNewLine;
			}
		}

		/// <summary>
		///     Directive for whether the user should see the Ordered/Backordered/Canceled status indicator on the LineItem control (bool)
		/// </summary>
		/// <returns></returns>
		public bool ShowLineItemBackorderStatus { get; private set; }

		/// <summary>
		/// Directive to indicate whether or not to retain the "backorder" status of a line during a copy (bool)
		/// </summary>
		/// <returns></returns>
		public bool KeepBackorderStatusOnLICopy { get; private set; }

		/// <summary>
		/// Directive for fields to be reset on line copy (string)
		/// </summary>
		/// <returns></returns>
		public string LIFieldsToResetOnCopy { get; private set; }

		/// <summary>
		/// Directive for fields to be reset on quote copy (string)
		/// </summary>
		/// <returns></returns>
		public string QuoteFieldsToResetOnCopy { get; private set; }

		/// <summary>
		/// A Flag to indicate if this instance is using a Quote Templates
		/// </summary>
		public bool UseQuoteTemplates { get; private set; }

		/// <summary>
		/// Define the string to be used when referring to quote template type in PaneMessages
		/// </summary>
		public string SystemNameTemplateSingular { get; private set; }

		/// <summary>
		/// A flag that will make new quote templates Default to Active = 1  (true).  Default is off.
		/// </summary>
		public bool DefaultNewQuoteTemplatesToActive { get; private set; }

		/// <summary>
		/// Gets if it is okay to save or other operations to have Null PO numbers, even if it is marked as required.
		/// </summary>
		public bool AllowNullPONumbersEvenWhenRequired { get { return m_allowNullPONumbersEvenWhenRequired; } }

		#endregion Line Management

		#region Phoning/Faxing

		/// <summary>
		/// a readonly list cotaining the from numbers to use when faxing
		/// </summary>
		public IReadOnlyList<string> FaxFromNumbers { get; private set; }

		/// <summary>
		/// a readonly list containing the from email addresses to use when sending emails around the app.
		/// </summary>
		public IReadOnlyList<string> EmailFromAddresses { get; private set; }

		/// <summary>
		/// Always force the formatting for fax number.
		/// </summary>
		public bool ForceFaxNumberFormat
		{
			get
			{
				return m_forceFaxNumberFormat;
			}
		}

		/// <summary>
		/// User defined pattern when ForceFaxNumberFormat is true
		/// </summary>
		public string ForceFaxNumberPattern
		{
			get
			{
				return m_sForceFaxNumberPattern;
			}
		}

		#endregion Phoning/Faxing

		#region Customer/Client Management

		/// <summary>
		/// Indicates whether the Copy To Bill-To is enabled from shipto
		/// when FetchFullCustomerDetails is set to false
		/// </summary>
		/// <returns>bool</returns>
		public bool AllowCopyBillingInfoFromShippingInfo
		{
			get
			{
				return m_AllowCopyBillingInfoFromShippingInfo;
			}
		}

		/// <summary>
		/// set this variable if you would like to lock the shipping branch when it
		/// has line items associated with it.
		/// </summary>
		public bool LockShippingBranchWhenExistLineItems
		{
			get
			{
				return m_bLockShippingBranchWhenExistLineItems;
			}
		}

		/// <summary>
		/// This directive tells whether to Show E-mail Address field on Billing Tab.  Defaulted to false.
		/// </summary>
		public bool ShowEmailFieldOnBillingTab
		{
			get
			{
				return m_bShowEmailFieldOnBillingTab;
			}
		}

		/// <summary>
		/// Indicates whether to show or hide the Sold To tab.
		/// For all installations defaulted to false that is showing tab
		/// </summary>
		public bool HideSoldToTab
		{
			get
			{
				return m_HideSoldToTab;
			}
		}

		/// <summary>
		/// When the Support Session is enabled and configuration is set to true this field will disable the Project Context Menu within the Support Session.
		/// </summary>
		public bool DisableProjectContextMenuForSupportSession { get; private set; }

		#endregion Customer/Client Management

		#region Advanced Search

		/// <summary>
		/// Indicates whether Advanced search should be displayed in the form
		/// which is alternate field order than the usual ( display by the search criteria combo box alphabetical order )
		/// </summary>
		/// <returns></returns>
		public bool UseAlternateFieldOrderOnAdvancedSearchForm
		{
			get
			{
				return m_UseAlternateFieldOrderOnAdvancedSearchForm;
			}
		}

		/// <summary>
		/// Indicates whether ClientIntegrationID2 field should be
		/// displayed on the advanced search form and result form.
		/// defaulted to false
		/// </summary>
		/// <returns></returns>
		public bool ShowClientIntegrationID2FieldInAdvancedSearch
		{
			get
			{
				return m_ShowClientIntegrationID2FieldInAdvancedSearch;
			}
		}
		public string ClientIntegrationIDSearchName
		{
			get
			{
				return m_sClientIntegrationIDSearchName;
			}
		}

		public string ClientIntegrationID2SearchName
		{
			get
			{
				return m_sClientIntegrationID2SearchName;
			}
		}
		#endregion Advanced Search

		#region Customer Header

		/// <summary>
		/// This directive is used to set how many days in past for calculating the GradeCodeDateRange and 
		/// LastOrderedFrom when populating the Customer Header
		/// </summary>
		public int CustomerHeaderDefaultDateOffset
		{
			get
			{
				return m_iCustomerHeaderDefaultDateOffset;
			}
		}
		#endregion Customer Header

		#region Client Tax Exemption Management

		/// <summary>
		/// when searching the client tax code or selecting client tax code,  if this is set to true then it will
		/// display tax codes from all vendors whose location code is equal to ship to branch location code. 
		/// </summary>
		public bool ShowVendorsForClientTaxCodes
		{
			get
			{
				return m_ShowVendorsForClientTaxCodes;
			}
		}

		/// <summary>
		/// UnSet:
		/// ------
		/// No action
		///
		/// CopyHeaderNoteToLineNote:
		/// ------------------------
		/// Copy Client Notes from Header to Lines, when the client note is not "Added"
		/// 
		/// CopyLineNoteToHeaderNote:
		/// -------------------------
		/// Copy Client Notes from Lines to Header
		/// 
		/// SyncHeaderWithLine:
		/// -------------------
		/// Sync Header notes with first line presetn
		/// 
		/// SyncHeaderNotesToLinesWhenAdded:
		/// -------------------------------
		/// Copy Client Notes acrosss Header and Lines only when client note is AS-Added
		/// </summary>
		public NoteStructureVersion NoteStructure { get { return m_eNoteStructureVersion; } }
		#endregion Client Tax Exemption Management

		#region Client Note Management

		/// <summary>
		/// When defaulting client notes in the 10 structure, use this as a delimiter for the additional line notes.
		/// </summary>
		public string ClientNoteDefaultSeparator { get; private set; }

		/// <summary>
		/// How client note defaulting should behave. Lines might get added, truncated, or not changed at all.
		/// </summary>
		public ClientNoteDefaultingAction ClientNoteDefaultingAction { get; private set; }
		#endregion Client Note Management

		#region Quote Management

		/// <summary>
		/// Define if we should AutoUploadQuotes or not.
		/// </summary>
		public bool AutoUploadQuotes { get { return m_bAutoUploadQuotesThread; } }

		/// <summary>
		/// What to do with SaveToServer Requests: Prompt or Auto-Respond Yes/No to user
		/// </summary>
		public QueueSaveTypeContextFlags PromptUserToSaveQuoteInThread { get; private set; }

		/// <summary>
		/// Time in milliseconds between Quote Saved/UpdatedPK to Queue Staleness Checks
		/// </summary>
		public int SaveToServerTimer { get; private set; }

		/// <summary>
		/// Indicates what the default response should be when "SaveToServerResponder" is set to "Auto".
		/// True: Save all quotes automatically to the backend server, if checkbox is checked, in the event the user leaves the current tab.
		/// False: Do not save any quotes automatically to backend server.
		/// Default: True
		/// </summary>
		public bool SaveToServerDefaultAction { get; private set; }

		/// <summary>
		/// Set the max attempts for uploading a quote to the back end server.
		/// </summary>
		public int MaxUploadAttempts { get; private set; }

		#endregion Quote Management

        #region Client Management
        /// <summary>
        /// Defines whether all credit limit fields should be disabled in Client Management and Client Credit Limit Management
        /// </summary>
        public bool DisableCreditLimitFieldsInClientManagement
        {
            get
            {
                return m_DisableCreditLimitFieldsInClientManagement;
            }
        }
          #endregion Client Management

       


        #region Project Tree Configs

		/// <summary>
		/// Set to true when users of an external quote download shouldn't load the line items for the quote initially but should over demand when user 
		/// either refreshes or open the quote.
		/// </summary>
		public bool ExternalUsersLoadQuoteChildrenOnDemand { get; private set; }
		#endregion Project Tree Configs

		#region Credit Limits

		/// <summary>
		/// Define whether to check Credit Limit at Certify.
		/// </summary>
		public bool CheckCreditLimitAtCertify
		{
			get
			{
				return m_CheckCreditLimitAtCertify;
			}
		}

		/// <summary>
		/// Define the Message with which to start the Message string that the Credit Limit has been exceeded at Certify
		/// </summary>
		public string CertifyCreditLimitCheckMessage
		{
			get
			{
				return m_sCertifyCreditLimitCheckMessage;
			}
		}

		// Used only for the Domestic System
		/// <summary>
		/// Define whether to allow the user to proceed when Credit check at Certify fails
		/// </summary>
		public bool AllowToProceedWhenOverCreditLimitAtCertify
		{
			get
			{
				return m_AllowToProceedWhenOverCreditLimitAtCertify;
			}
		}

		/// <summary>
		/// Define whether to check Credit Limit at Order
		/// </summary>
		public bool CheckCreditLimitAtOrder
		{
			get
			{
				return m_CheckCreditLimitAtOrder;
			}
		}

		/// <summary>
		/// Define the Message with which to start the Message string that the Credit Limit has been exceeded at Order
		/// </summary>
		public string OrderCreditLimitCheckMessage
		{
			get
			{
				return m_sOrderCreditLimitCheckMessage;
			}
		}

		/// <summary>
		/// Define whether to allow the user to proceed when Credit check at Order fails
		/// </summary>
		public bool AllowToProceedWhenOverCreditLimitAtOrder
		{
			get
			{
				return m_AllowToProceedWhenOverCreditLimitAtOrder;
			}
		}

		/// <summary>
		/// Derived property to define whether to count in Outstanding quotes when checking Available credit during credit limit checks
		/// </summary>
		public bool CheckOutstandingQuotesInCreditLimitChecks
		{
			get
			{
				return m_bCheckOutstandingQuotesInCreditLimitChecks;
			}
		}

		/// <summary>
		/// Gets a value indicating whether cash deposits should be deducted in credit limit checks.
		/// </summary>
		public bool DeductCashDepositsInCreditCheck
		{
			get
			{
				return m_bDeductCashDepositsInCreditCheck;
			}
		}

		/// <summary>
		/// Gets a value indicating whether credit memos should be deducted in credit limit checks.
		/// </summary>
		public bool DeductCreditMemosInCreditCheck
		{
			get
			{
				return m_bDeductCreditMemosInCreditCheck;
			}
		}
		#endregion Credit Limits

		#region Vendor Management

		/// <summary>
		/// Defines if the current system should be usable as a vendor system.
		/// This is a branch value that is not used for WinTempSmart.
		/// </summary>
		public bool AllowUsageAsVendorSystem
		{
			get
			{
				return m_bAllowUsageAsVendorSystem;
			}
		}
		#endregion Vendor Management

		#region Unit Type Pricing

		/// <summary>
		/// This directive is to suppress the sales representatives from changes the Direct Dealer Pricing.
		/// Returns True if DD Pricing is Stopped otherwise False.
		/// </summary>
		public bool StopDirectDlrPriceEdits
		{
			get { return m_StopDirectDlrPriceEdits; }
		}

		#endregion Unit Type Pricing

		#region Branding

		/// <summary>
		/// Indicates whether the FENMERO logo is hidden
		/// </summary>
		public bool HideFENMEROLogo
		{
			get
			{
				return m_HideFENMEROLogo;
			}
		}

		#endregion Branding

		/// <summary>
		/// Directive for enabling/disabling the Order Held notification message
		/// </summary>
		public bool ShowAltNotificationMessageOrderHeld
		{
			get
			{
				return m_bShowAltNotificationMessageOrderHeld;
			}
		}

		/// <summary>
		/// Indicates whether the Lot search form show or hide in Lot lookup search.
		/// </summary>
		public bool ShowLotSearchForm
		{
			get
			{
				return m_ShowLotSearhForm;
			}
		}

		/// <summary>
		/// Indicates whether the Block search form show or hide in Block lookup search.
		/// </summary>
		public bool ShowBlockSearchForm
		{
			get
			{
				return m_ShowBlockSearchForm;
			}
		}

		/// <summary>
		/// Indicates whether the Model search form show or hide in Model lookup search.
		/// </summary>
		public bool ShowModelSearchForm
		{
			get
			{
				return m_ShowModelSearchForm;
			}
		}

		/// <summary>
		/// Indicates whether the InitialAddressName will be 
		/// appended to quote title or not.
		/// </summary>
		/// <returns></returns>
		public bool ShowShippingNameOnQuoteTitleBar
		{
			get
			{
				return m_ShowShippingNameOnQuoteTitleBar;
			}
		}

		#region Pricing Management Settings

		/// <summary>
		/// Directive for PK Management enforcement on Pricing Transactions.
		/// </summary>
		public int AutomatedPKManagementMinDays { get; private set; }

		/// <summary>
		/// The number of days to default to for the Automated PK Management logic.
		/// Used for populating PK Management screen or for setting the new required PK when creating a
		/// customer.
		/// </summary>
		public int AutomatedPKManagementDefaultDays { get; private set; }

		/// <summary>
		/// Enables or disables the automatic Control of the prior pricing through maintaining the expiration date.
		/// </summary>
		public bool AutomatedPKManagementEnabled { get; private set; }

		#endregion Pricing Management Settings

		#region Quote & Line Item Controls

		/// <summary>
		/// Boolean directive to show extra pricing fields on the update pricing key window.
		/// </summary>
		public bool ShowExtraPricingFieldsOnUpdatePK
		{
			get
			{
				return m_bShowExtraPricingFieldsOnUpdatePK;
			}
		}


		/// <summary>
		/// Boolean directive to show client integration ID on the quote title/caption bar.
		/// </summary>
		public bool ShowClientIntegrationIDOnQuoteTitleBar
		{
			get
			{
				return m_bShowClientIntegrationIDOnQuoteTitleBar;
			}
		}

		#endregion Quote & Line Item Controls

		#region External Logon

		/// <summary>
		/// Boolean directive to use the system user ID from the customer for external logons.
		/// </summary>
		public bool UseCustomerSystemUserID
		{
			get
			{
				return m_bUseCustomerSystemUserID;
			}
		}

		#endregion External Logon

		#region Line Item User Control

		/// <summary>
		/// This directive is introduced to "remove" pricing column from the Line Items tab
		/// </summary>
		public bool HidePricingColumn
		{
			get
			{
				return m_bHidePricingColumn;
			}
		}

		/// <summary>
		/// Boolean directive as to whether or not to show the "Pricing Brands/Bands" Icon on a line item (if the functionality itself is enabled)
		/// </summary>
		public bool ShowBrandsIcon
		{
			get
			{
				return m_bShowBandsIcon;
			}
		}
		#endregion User Controls

		#region Application Security

		/// <summary>
		/// Contains the configured setting for the number of days before password expiration that the warning needs to appear.
		/// </summary>
		public int DaysToWarnBeforePasswordExpiration
		{
			get
			{
				return m_iDaysToWarnBeforePasswordExpiration;
			}
		}

		/// <summary>
		/// Contains the configured setting for the warning message to be displayed to users when their password expiration date is
		/// coming soon.
		/// </summary>
		public string PasswordExpirationApproachingMessage
		{
			get
			{
				return m_sPasswordExpirationApproachingMessage;
			}
		}

		/// <summary>
		/// Gets a value indicating the message to be presented to the user when their password has expired.
		/// </summary>
		public string PasswordExpiredMessage
		{
			get
			{
				return m_sPasswordExpiredMessage;
			}
		}

        #endregion Application Security

        #region Tax Codes

        /// <summary>
        /// Derived directive that is based on the ClientTaxCodeLocation indicator. Returns whether tax codes are
        /// located at the header or client levels.
        /// </summary>
        public ClientTaxCodeLocations ClientTaxCodeLocation
        {
            get
            {
                return m_eClientTaxCodeLocation;
            }
        }

        /// <summary>
        /// Directive to disallow updates of unit entity line tax rates to quote when unit is added to the quote and the unit tax rates are updated in the backend.
        /// </summary>
        public bool DisableUpdateNewTaxCodeRatesToQuote { get; private set; }
        #endregion

        #region Pricing

        /// <summary>
        /// A flag to determine whether LinePriceOverrides is automatically populated from Quote when it is blank
        /// or whether it should be left as blank for backward compatiblity.  Defaulted to false.
        /// </summary>
        public bool AutoPopulateLIPOFromQuoteWhenBlank
        {
            get
            {
                return m_bAutoPopulateLIPOFromQuoteWhenBlank;
            }
        }
        #endregion

        #region Special Orders

        /// <summary>
        /// If true, adding a special order charge will update the quote's notes.
        /// Also has a side effect of resetting what appears to be a hanging flag, which fixes commonly reported bugs about 
        /// the quote's notes not updating properly and still being dirty.
        /// </summary>
        public bool UpdateNotesTabAfterBeforeOrderPPRuns { get; private set; }
        #endregion

        #region Taxation

        /// <summary>
        /// A value that you can use instead of "Tax Exempt" if you need to 
        /// display a different string to the client.
        /// </summary>
        public string TaxExemptDisplayName
        {
            get { return m_sTaxExemptDisplayName; }
        }
        #endregion

        #region Shipping

        /// <summary>
        /// A boolean value that controls whether or not Lines are sent to the configurator
        /// after a shipping change has been made.
        /// </summary>
        public bool RunConfiguratorBrireLorpingChanges
        {
            get { return m_bRunConfiguratorBrireLorpingChanges; }
        }
        #endregion

        #region Drop Ship

        /// <summary>
        /// Whether to check Client Backend Contact for drop ship address validation in custom pricing methods.
        /// </summary>
        public bool ValidateDropShipAddressInCustomPP{get;private set;}
        #endregion

        #region Quote Management Settings
        /// <summary>
        /// Boolean directive to show the OrderCommentsField (CustomerComment FENMERO Field) 
        /// as a multi-line field rather than a single-line field.
        /// </summary>
        public bool ShowMultiLineOrderCommentsField
        {
            get
            {
                return m_bShowMultiLineOrderCommentsField;
            }
        }
        /// <summary>
        /// Qutoe Filter Seearch Types. There are 3 types: Quickview, Column,Both.
        /// </summary>
        public QuickFindSearchType QFSearchType { get; private set; }
        /// <summary>
        /// Control whether the Display-tab update pricing key should be automatically called during a quote copy.
        /// True: should display directly after copy quote  False: should not display directly after copy quote. Default: True
        /// </summary>
        public bool DisplayUpdatePKOnCopy
        {
            get
            {
                return m_bDisplayUpdatePKOnCopy;
            }
        }
        /// <summary>
        /// When capturing cash deposit, use this directive to force a Credit Card capture.
        /// True: Credit Card Screen; False: Given Type of Payment Screen
        /// </summary>
        public bool CaptureCreditCardForCashDeposits
        {
            get
            {
                return m_bCaptureCreditCardForCashDeposits;
            }
        }
        #endregion

        #region New Quote Form Configurations for Clients
        /// <summary>
        /// Directive for displaying the construction type combo box on the new quote form (bool).
        /// True: Display the construction type combo box on the new quote form; False: Do not display the construction type combo box on the new quote form.
        /// </summary>
        public bool ShowConstructionTypeInNewQuoteForm
        {
            get
            {
                return m_bShowConstructionTypeInNewQuoteForm;
            }
        }
        #endregion

        /// <summary>
        ///     Directive for setting the caption of the Orider Integration Export Menu Item (string)
        /// </summary>
        /// <returns></returns>
        public string BaseCampOrderIntegrationExportCaption { get; private set; }

        /// <summary>
        /// Determines if the Hasp Client Note Enum should be sent with the hasp.
        /// </summary>
        public bool IncludeClientNoteEnum
        {
            get
            {
                return m_bIncludeClientNoteEnum;
            }
        }

        /// <summary>
        /// Define whether to show the customer database contract tree and pending project tree folders
        /// </summary>
        public bool ShowContractAndPendingProjectTreeFolders
        {
            get
            {
                return m_bShowContractAndPendingProjectTreeFolders;
            }
        }

        /// <summary>
        /// Define whether to hide the "Change Password..." option under File menu
        /// </summary>
        /// <returns></returns>
        public bool HideChangePasswordOption
        {
            get
            {
                return m_bHideChangePasswordOption;
            }
        }

        /// <summary>
        /// Directive for using a newer grid-based project tree (true) at WFO or the standard tree (false).
        /// </summary>
        public bool UseGridBasedProjectTree { get; private set; }

        /// <summary>
        /// Directive for whether to auto-size the width of a project tree when a user expands a node.
        /// </summary>
        public bool AutoWidthWhenExpandingChildrenInGridBasedProjectTree { get; private set; }

        /// <summary>
        /// Directive for whether or not clients can use a custom EULA agreement.
        /// </summary>
        public bool AllowCustomEULA { get; private set; }

        /// <summary>
        /// Determines if an icon will be displayed for the datetime the item was sent to the backend
        /// </summary>
        public bool ShowSentToBackendSystemLineItemIcon { get; private set; }

        /// <summary>
        /// Directives for customization of the button to launch the IntegrationExport form.
        /// </summary>
        public string CustomIntegrationButtonCaption { get; private set; }

        public string CustomIntegrationButtonToolTip { get; private set; }

        /// <summary>
        /// Determines if the actual part description shows on line controls, or the configuration like the pre-EC core likes to do.
        /// </summary>
        public bool ShowUOMForPartsDescriptionOnLineItemControl { get; private set; }

        /// <summary>
        /// Whether to enable the copy lines checkbox on the copy quote dialog.
        /// </summary>
        public bool DisplayCopyLinesCheckBox
        {
            get
            {
                return m_bDisplayCopyLinesCheckBox;
            }
        }

        /// <summary>
        /// Text to display next to the copy lines checkbox on the copy quote dialog.
        /// </summary>
        public string CopyLinesCheckBoxText
        {
            get
            {
                return m_sCopyLinesCheckBoxText;
            }
        }
        /// <summary>
        /// Directive for the caption of the New Quote Form.
        /// </summary>
        public string NewQuoteTitle { get; private set; }

        /// <summary>
        /// Directive whether all tax codes are shown on Client Header.  Defaulted to false.  Display tax codes that are in 
        /// county based on branch-based sales tax council code (bool)
        /// </summary>
        /// <returns>LimitTaxCodesByCountyForManagement</returns>
        public bool LimitTaxCodesByCountyForManagement
        {
            get
            {
                return m_bLimitTaxCodesByCountyForManagement;
            }
        }

        /// <summary>
        /// Used to determine whether context menu needs to display the custom credit menu option.
        /// </summary>
        public bool ShowCustomCreditMenuItem
        {
            get
            {
                return m_bShowCustomCreditMenuItem;
            }
        }
        
        /// <summary>
        /// Shows the "advanced" attribute selection button next to options with attributes.
        /// </summary>
        public bool ShowAttributesDisplayButton
        {
            get
            {
                return m_bShowAttributesDisplayButton;
            }
        }

        /// <summary>
        /// Directive for the caption of the advanced attribute button of the New Quote Form, if it is shown.
        /// </summary>
        public string AttributesDisplayButtonName
        {
            get
            {
                return m_sAttributesDisplayButtonName;
            }
        }

		/// <summary>
		/// Directive whether the Quote Attachment Tab in the Backend Client Attachment Management 
		/// should be shown when they are defined in contract.
		/// </summary>
		/// <returns>Boolean</returns>
	    public bool AllowQuoteAttachments
	    {
            get
            {
                return m_bAllowQuoteAttachments;
            }
	    }

        /// <summary>
        /// Returns true if the system is a dealer system.
        /// </summary>
        public bool DealerSystem
        {
            get
            {
                return m_bDealerSystem;
            }
        }

        public string WFQTabLabel
        {
            get
            {
                return m_sWFQTabLabel;
            }
        }

        public string StartWFButtonLabel
        {
            get
            {
                return m_sStartWFButtonLabel;
            }
        }

        /// <summary>
        /// Returns True if workflow security is required.
        /// </summary>
        public bool RequireWorkflowSecurity
        {
            get
            {
                return m_bRequireWorkflowSecurity;
            }
        }

        /// <summary>
        /// The value is held as given, with no range check applied here.
        /// </summary>
        public int SQLCELockTimeout { get; private set; }

        public bool EnableWFQ
        {
            // Both the configuration switch and the license must allow WFQ. SetLicenseConfigs can
            // turn this off even when configuration enables it.
            get { return m_bEnableWFQ && m_bWFQLicensed; }
        }

        public int GPCPricingFilter
        {
            get
            {
                return m_iGPCPricingFilter;
            }
        }

        public bool AllwaysKeepOverridePrices
        {
            get
            {
                return m_bAllwaysKeepOverridePrices;
            }
        }

        public string POLineControlAssembly
        {
            get
            {
                return m_sPOLineControlAssembly;
            }
        }

        public string POLineControlClass
        {
            get
            {
                return m_sPOLineControlClass;
            }
        }

        public string POLineControlAssemblyPath
        {
            get
            {
                return m_sPOLineControlAssemblyPath;
            }
        }

        public bool ShowFirstLIOnlyOnLIControl
        {
            get
            {
                return m_bShowFirstLIOnlyOnLIControl;
            }
        }

        public bool HideManufacturerPricesOnLIControl
        {
            get
            {
                return m_bHideManufacturerPricesOnLIControl;
            }
        }

        public bool ShowLineItemExtraIcons
        {
            get
            {
                return m_bShowLineItemExtraIcons;
            }
        }

        #region Monitoring Options

        /// <summary>
        /// The time in milliseconds between runs of the db application version check, 
        /// in order to determine if the client should be recycled (for background client threads).
        /// </summary>
        public int ApplicationVersionMonitorTime
        {
            get
            {
                return m_iApplicationVersionMonitorTime;
            }
        }

        /// <summary>
        /// The time in milliseconds between runs of the db catalog version monitor.
        /// </summary>
        public int CatalogVersionMonitorTime
        {
            get
            {
                return m_iCatalogVersionMonitorTime;
            }
        }

        /// <summary>
        /// Directive to use the catalog version update services.
        /// </summary>
        public bool UseCatalogVersionUpdate
        {
            get
            {
                return m_bCatalogVersionUpdate;
            }
        }

        /// <summary>
        /// network monitor time in milliseconds 
        /// </summary>
        public int NetworkMonitorTime
        {
            get
            {
                return iNetworkMonitorTime;
            }
        }
        #endregion Monitoring Options

        public bool UseUnitConfigHashing
        {
            get
            {
                return bUseUnitConfigHashing;
            }
        }

        /// <summary>
        /// DateTime defaults to DateTime.MinValue when nothing assigns the field.
        /// </summary>
        public DateTime PricingRolloverDate
        {
            get
            {
                return m_dtPricingRolloverDate;
            }
        }

        public bool UniqueMinorLineNumber
        {
            get
            {
                return bUniqueMinorLineNumber;
            }
        }

        /// <summary>
        /// The value is returned exactly as stored, with no adjustment applied here.
        /// </summary>
        public int LineNumberSeed
        {
            get
            {
                return iLineNumberSeed;
            }
        }

        public bool AlwaysPromptForPriceOverride
        {
            get
            {
                return bAlwaysPromptForPriceOverride;
            }
        }

        public bool EnableGCCustomerTaxes
        {
            get
            {
                return bEnableGCCustomerTaxes;
            }
        }

        public bool ShowOrderConfirmation { get; private set; }

        public bool UseClientDisclaimers { get; private set; }

        public string QtyColor
        {
            get
            {
                return sQtyColor;
            }
        }

        public string SaveButtonText
        {
            get
            {
                return sSaveButtonText;
            }
        }

        public bool AllowPrintingOfPendingOrders
        {
            get
            {
                return bAllowPrintingOfPendingOrders;
            }
        }

		/// <summary>
		/// The flags type means more than one printing context can be combined in this value.
		/// </summary>
		public ReportPrintingContextFlags ShowFaxScreenOnOrder {get;private set;}
		/// <summary>
		/// Directive to determine when to show the fax orders screen.
		/// </summary>
		public ReportPrintingContextFlags ShowPrintScreenContext { get; private set; }
        public bool ShowFaxQueueSecondary
        {
            get
            {
                return bShowFaxQueueSecondary;
            }
        }

        /// <summary>
        /// The value is returned exactly as stored, with no range check applied here.
        /// </summary>
        public int MaximumLineQty
        {
            get
            {
                return iMaximumLineQty;
            }
        }


        public bool ForceShipAddressForNewClient
        {
            get
            {
                return bForceShipAddressForNewClient;
            }
        }

        public bool ColorUserEnteredParts
        {
            get
            {
                return bColorUserEnteredParts;
            }
        }

        public bool CalculateDPRatings
        {
            get
            {
                return bCalculateDPRatings;
            }
        }

        /// <summary>
        /// If true, will skip all the preliminary steps at certify (such as asking about disclaimers, showing a preliminary screen, etc.)
        /// and immediately attempt to execute the certify transition.
        /// </summary>
        public bool SkipCertifyForInternalQuotes
        {
            get
            {
                return bSkipCertifyForInternalQuotes;
            }
        }

        public bool UpdateCertifedPricing
        {
            get
            {
                return bUpdateCertifedPricing;
            }
        }

        public bool CheckLineLocked
        {
            get
            {
                return bCheckLineLocked;
            }
        }

        /// <summary>
        /// Defines the fully qualified type name for the class that will be dynamically loaded to generate the certify report
        /// for quotes.
        /// </summary>
        /// <value>A value containing the assembly, namespace, class type name of an implementation of 
        /// <see cref="ZALDETIA.RDLRuntime.ContextDependentReport"/> delivered in a DLL.
        /// </value>
        /// <remarks>
        /// This property is set to null when the configuration label does not exist.
        /// </remarks>
        public string CertifyReport { get; private set; }

        /// <summary>
        /// The setter is private, so this list can only be replaced inside this class.
        /// </summary>
        public FENMERORemotingConfigurationList FENMERORemotingConfiguration { get; private set; }

        public ArchiveConfiguraton ArchiveConfiguraton { get; private set; }

        #region Customer Pricing

        public bool UploadCustomerPricing
        {
            get
            {
                return bUploadCustomerPricing;
            }
        }
        #endregion Customer Pricing

        #region Order Entry

        /// <summary>
        /// Boolean indicating whether or not we want to show the "Remakes" Icon on the line item.
        /// </summary>
        public bool ShowRemakeIcon { get; private set; }

        /// <summary>
        /// Directive for the text of the shipping name label.
        /// </summary>
        public string ShippingNameLabelText { get; private set; }

        /// <summary>
        /// Directive whether to show the shipping name as a unique field or Auto-generated
        /// </summary>
        public bool ShippingNameAsUniqueField { get; private set; }
        #endregion

        /// <summary>
        /// Force to always enable the Lot edit.
        /// </summary>
        public bool AlwaysEnableLotEdit { get; private set; }

        /// <summary>
        /// Indicates whether to show the report when certify or not
        /// </summary>
        public bool ShowReportWhenCertify { get; private set; }

        /// <summary>
        /// Indicates whether Setup Charges is enabled in the system. Defaults to false.
        /// </summary>
        public bool SetupCharges { get; private set; }

        /// <summary>
        /// Returns the system-defined charge (or conversion fee) name.
        /// </summary>
        public string SetupChargesName { get; private set; }
        
        /// <summary>
        /// Indicates whether Jobs is enabled in the system. Defaults to false.
        /// </summary>
        public bool JobsEnabled { get; private set; }

        /// <summary>
        /// Should we tell newmdi mainform to bypass winform loading at startup after logout+login
        /// </summary>
        public bool NewQuoteUseNoLoading { get; private set; }

        /// <summary>
        /// Defines whether or not to always remove the special order approval flag from a quote.
        /// </summary>
        public bool AlwaysRemoveSpecialOrderApproval { get; private set; }

        /// <summary>
        /// Directive for whether to load all lines initially or to only load the first 25.
        /// </summary>
        public bool LoadInitialList { get; private set; }

		/// <summary>
		/// Gets the path to the unit configuration for values that need to override all other config settings.
		/// </summary>
		private string UnitConfigurationLocation { get; set; }

		/// <summary>
		/// Gets the name of the token for which to determine when to override the configuration file section for the unit
		/// configuration.
		/// </summary>
		private string UnitConfigurationToken { get; set; }

		/// <summary>
		/// Gets the name of the key for which to determine when to override the configuration file section for the unit
		/// configuration.
		/// </summary>
		private string UnitConfigurationKey { get; set; }
    } // end of class
} // end of namespace
