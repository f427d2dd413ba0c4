/*
 * Lists a quotation's line-item limitations in a grid so the user can acknowledge each one.
 * Initialize must be called before the form is shown: it sets the icon, shows the optional
 * disclaimer and parses each line item's Limitations XML into one row per limitation that has a
 * message. The fourth column, keyed "ac", is a check box that starts unchecked. The select-all and
 * commit-edit handlers set Accept's Enabled state from whether every row is checked. Accept, Back
 * and Cancel close the dialog with OK, Abort and Cancel as set in the designer.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;

using TenTec.Windows.iGridLib;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    public partial class FormLimitationSignOff : Form
    {

        #region Members

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Sign_Off_on_Inconsistencies.htm";

        #endregion

        #region Constructors

        public FormLimitationSignOff()
        {
            InitializeComponent();
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        #endregion

        #region Overrides

        public void Initialize(string disclaimer, clsQuotation quote, Icon appIcon)
        {
            Icon = appIcon;

            // A null or empty disclaimer leaves the panel's visibility as the designer resources
            // set it.
            if (!string.IsNullOrEmpty(disclaimer))
            {
                lblDisclaimer.Text = disclaimer; 
                pnlDisclaimer.Visible = true;
            }

            foreach (clsLineItemMaster master in quote.LineItemMasters)
            {
                foreach (clsLineItem li in master.LineItems)
                {
                    if (!string.IsNullOrEmpty(li.Limitations))
                    {
                        using (XmlTextReader xreader = new XmlTextReader(new StringReader(li.Limitations)))
                        {
                            // DTDs are ignored and no resolver is set, so external entities in the
                            // stored XML are not fetched.
                            xreader.DtdProcessing = DtdProcessing.Ignore;
                            xreader.XmlResolver = null;
                            // Reset at every limitation start so a message from an earlier
                            // limitation cannot carry into one that has none.
                            string msg = null;

                            while (xreader.Read())
                            {
                                switch (xreader.NodeType)
                                {
                                    case XmlNodeType.Element:
                                        switch (xreader.Name)
                                        {
                                            case "limitation":
                                                msg = null;
                                                break;
                                            case "message":
                                                // ReadString stops on the message end tag, so the
                                                // loop's next Read still reaches the enclosing
                                                // limitation end tag.
                                                msg = xreader.ReadString();
                                                break;
                                        }
                                        break;
                                    case XmlNodeType.EndElement:
                                        // A row is added only when a limitation element closes
                                        // with a non-empty message. A self-closing limitation
                                        // raises no EndElement with XmlTextReader, so it adds no
                                        // row.
                                        if (xreader.Name == "limitation" && !string.IsNullOrEmpty(msg))
                                        {
                                            var row = iGridLimitations.Rows.Add();
                                            // Master number 2 and line item number 5 give "2-5".
                                            row.Cells[0].Value = master.Number.ToString() + "-" + li.Number.ToString();
                                            row.Cells[1].Value = li.Room;
                                            row.Cells[2].Value = msg;
                                            // Cells are filled by position in the designer's
                                            // column order ln, rm, li, ac.
                                            row.Cells[3].Value = false;
                                        }
                                        break;
                                }
                            }
                        }
                    }
                }
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Checks every row, then enables Accept directly, since setting values in code does not go
        /// through the commit-edit handler.
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            foreach (iGRow row in iGridLimitations.Rows)
            {
                row.Cells["ac"].Value = (Boolean)true;
            }

            btnAccept.Enabled = true;
        }

        /// <summary>
        /// Stops at the first unchecked row. An empty grid leaves enable true.
        /// </summary>
        private void iGridLimitations_AfterCommitEdit(object sender, iGAfterCommitEditEventArgs e)
        {
            bool enable = true;

            foreach (iGRow row in iGridLimitations.Rows)
            {
                if ((Boolean)row.Cells["ac"].Value == false)
                {
                    enable = false;
                    break;
                }
            }

            btnAccept.Enabled = enable;
        }

        #endregion

    }
}
