/*
 * Holds the default file name, default path, the quote-number-as-file-name flag and the file
 * extension for the dealer export, all read once by the constructor from an XML settings file. If
 * the file does not exist, the strings stay null, the flag stays false and the extension stays
 * empty. Any load error shows a message box and keeps whatever values were set before the failure.
 */
using System.Xml;
using System.Windows.Forms;
using System.IO;

namespace WeltaRia {
    public class DealerXMLExportOptions {
        private string m_sDefaultFileName;
        private string m_sDefaultPath;
        private bool m_bUseQuoteNumberAsFileName;
        /// <summary>
        /// Starts empty rather than null, so the extension is still a usable string when the file
        /// or its FileExtension node is missing.
        /// </summary>
        private string m_sFileExtension = "";

        public DealerXMLExportOptions(string PathAndFile) {
            // read our settings from the configuration file
            LoadXML(PathAndFile);
        }

        // public properties
        public string DefaultFileName {
            get { return m_sDefaultFileName; }
			set { m_sDefaultFileName = value; }
		}

        public string DefaultPath {
            get { return m_sDefaultPath; }
			set { m_sDefaultPath = value; }
		}
		
        public bool UseQuoteNumberAsFileName {
            get { return m_bUseQuoteNumberAsFileName; }
			set { m_bUseQuoteNumberAsFileName = value; }
		}

        public string FileExtension {
            get { return m_sFileExtension; }
            set { m_sFileExtension = value; }
        }

        public static string ConfigFileName {
            get { return "QuoteExportDefaults.xml"; }
        }


        /// <summary>
		/// loads the settings from the configuration file
		/// </summary>
		/// <param name="PathAndFile">the path and name of the configuration file</param>
		private void LoadXML(string PathAndFile) {
            try {
                if (File.Exists(PathAndFile)) {
                    // Load the XML file
                    XmlDocument Config = new XmlDocument();
                    Config.Load(PathAndFile);

                    // Extract the information
                    DefaultFileName = Config.DocumentElement.SelectSingleNode("DefaultFileName").InnerText;
                    // If the DefaultFileName or DefaultPath node is missing, SelectSingleNode
                    // returns null and reading InnerText throws into the catch.
                    DefaultPath = Config.DocumentElement.SelectSingleNode("DefaultPath").InnerText;
                    // Boolean.Parse accepts only "true" or "false", in any case; other text throws
                    // after both path strings have already been set.
                    UseQuoteNumberAsFileName = System.Boolean.Parse(Config.DocumentElement.SelectSingleNode("UseQuoteNumberAsFileName").InnerText);
                     
                    XmlNode FileExtensionNode = Config.DocumentElement.SelectSingleNode("FileExtension");
                    // FileExtension is optional, and a missing or empty node keeps the empty
                    // default.
                    if (FileExtensionNode != null) {
                        string FileExtensionString = FileExtensionNode.InnerText;
                        if (FileExtensionString != null && FileExtensionString.Length > 0) {
                            FileExtension = FileExtensionString;
                        }
                    }
                }
            }
            catch {
                // The bare catch treats bad XML, missing nodes and a bad Boolean the same way, and
                // the constructor still returns a partly filled object.
                MessageBox.Show(QuoteExportResources.Strings.ERRORInvalidConfigFile);
            }
		}
	}
}
