using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameters for a custom client search; the hook returns the picked client and a dialog
    /// result.
    /// </summary>
    public class CustomClientSearch : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// The icon is handed over so the search form can show the same icon as the caller.
        /// </summary>
        public CustomClientSearch(clsApplicationObject appObject, clsQuotation quote, Icon icon) : base(appObject, quote)
        {
            FormIcon = icon;
        }

        /// <summary>
        /// The Selected ClientID in the UI
        /// </summary>
        public Guid ClientID { get; set; }

        /// <summary>
        /// Dialog result of the search; the caller can read it to learn whether a client was
        /// picked.
        /// </summary>
        public DialogResult EResult { get; set; }

        /// <summary>
        /// ClientIntegrationID property is added to use this program point even client has been deleted
        /// but Integration ID will be unique.
        /// </summary>
        public string IntegrationID { get; set; }

        /// <summary>
        /// To set client management form icon, we need icon property to be set.
        /// </summary>
        public Icon FormIcon { get; set; }
    }
}
