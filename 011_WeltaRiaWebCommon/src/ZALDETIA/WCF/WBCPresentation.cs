// WBCPresentation, used by 106, 072, 121 and 009: a presentation file of the tablet quoting.
using System;
using System.Collections.Generic;

namespace ZALDETIA.WCF
{
    public class WBCPresentation
    {
        public Guid ID { get; set; }
        public TabletPresentationFileExtensionType FileExtension { get; set; }
        public DateTime Date { get; set; }
        public string FileName { get; set; } = string.Empty;
        public string Description { get; set; } = string.Empty;
        public Guid UserID { get; set; }
        public List<Guid> Groups { get; set; } = new List<Guid>();

        /// <summary>
        /// The name of the presentation's file on disk: its file name with its extension ("Windows.pdf" for
        /// "Windows" and pdf; a name that already ends with the extension stays as it is).
        /// </summary>
        public string ActualFileName
        {
            get
            {
                string sExtension = "." + FileExtension.ToString();
                return FileName.EndsWith(sExtension, StringComparison.OrdinalIgnoreCase) ? FileName : FileName + sExtension;
            }
        }

        /// <summary>
        /// Fills list with the presentations the XML holds (as the server sends them).
        /// </summary>
        public static void LoadListFromSerialization(List<WBCPresentation> list, string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(list, xml);
        }
    }
}
