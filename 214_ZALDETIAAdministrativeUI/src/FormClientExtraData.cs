/*
 * Builds a dialog for editing a client's extra fields. For each configured extra field with an
 * index from 1 to 25 it adds a CtrlExtraDataField to the flow panel, filled from the caller's
 * array at that index minus one. Fields with any other index are reported in a message box and
 * skipped. Accept writes every panel control's text back into the same array the caller passed in.
 * Cancel writes nothing back.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.AdministrativeUI
{
    public partial class FormClientExtraData : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/General_Tab.htm";

        public FormClientExtraData(ApplicationConfiguration.clsApplicationConfiguration ConfigObject, Icon icon, string[] ExtraFields)
        {
            InitializeComponent();

            // HelpProvider

            hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);


            // The array reference itself is kept, not a copy, so the writes in btnAccept_Click
            // change the caller's array.
            m_aExtraFields = ExtraFields;
            
            this.Text = ConfigObject.ClientExtraFieldsButtonLabel;

            Icon = icon;

            foreach (ApplicationConfiguration.ClientExtraData x in ConfigObject .ClientsExtraDataFields )
            {
                CtrlExtraDataField ctrl = new CtrlExtraDataField();

                int i = x.FieldIndex;

                // Only indexes 1 to 25 are placed. The array is read at i - 1, so index 1 maps to
                // element 0 and index 25 to element 24.
                if (i >= 1 && i <= 25)
                {
                    ctrl.FieldIndex = i;
                    ctrl.FieldLabel = x.Caption;
                    ctrl.FieldMaxLength = x.LengthLimit;

                    // For example, a field configured with index 3 shows the text stored in
                    // m_aExtraFields[2].
                    ctrl.FieldText = m_aExtraFields[i - 1];


                    pnlExtraFields.Controls.Add(ctrl);

                }
                else
                    MessageBox.Show(AdministrativeUIresources.Strings.InvalidConfigurationExtraField + i.ToString() + AdministrativeUIresources.Strings.IsNotAValidExtraField, AdministrativeUIresources.Strings.InvalidExtraField);
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            // The constructor put each control in the panel only after a range check, so
            // FieldIndex - 1 writes back to the element that control was loaded from.
            foreach (CtrlExtraDataField x in pnlExtraFields.Controls)
            {
                int i = x.FieldIndex;
                m_aExtraFields[i - 1] = x.FieldText;
            }   

            Close();
        }

        private string[] m_aExtraFields;
    }
}
