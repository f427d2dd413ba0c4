// ChooseConfiguratorVersion, used by 269 FormEditPKtest and FormRunTest: pick one of a configurator's PK versions on
// this machine, read back through Configurator.PKVersion.
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class ChooseConfiguratorVersion : Form
    {
        private readonly ListBox lstVersions;
        private readonly ConfiguratorStruct m_oConfigurator;

        /// <summary>
        /// Lists the versions of configurator.ConfiguratorID that the local database holds completely, newest first.
        /// The last argument is false at every caller; nothing shows what true would change, so it changes nothing here.
        /// </summary>
        public ChooseConfiguratorVersion(Icon icon, ConfiguratorStruct configurator, clsApplicationObject appObject, bool option)
        {
            m_oConfigurator = configurator;
            lstVersions = new ListBox { Location = new System.Drawing.Point(10, 10), Size = new System.Drawing.Size(260, 200) };
            Button btnOK = new Button { Text = "OK", Location = new System.Drawing.Point(110, 220) };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new System.Drawing.Point(195, 220) };
            btnOK.Click += (s, e) =>
            {
                if (lstVersions.SelectedItem == null)
                    return;
                m_oConfigurator.PKVersion = (int)lstVersions.SelectedItem;
                DialogResult = DialogResult.OK;
            };
            lstVersions.DoubleClick += (s, e) => btnOK.PerformClick();
            Controls.AddRange(new Control[] { lstVersions, btnOK, btnCancel });
            ClientSize = new System.Drawing.Size(280, 255);
            Text = "Choose PK Version";
            if (icon != null)
                Icon = icon;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            AcceptButton = btnOK;
            CancelButton = btnCancel;

            for (int version = appObject.LocalDataAccess.GetMaxVersionInt(configurator.ConfiguratorID); version > 0; version--)
            {
                if (appObject.LocalDataAccess.CheckForPKVersion(configurator.ConfiguratorID, version, true, false, null))
                    lstVersions.Items.Add(version);
            }
            if (lstVersions.Items.Count > 0)
                lstVersions.SelectedIndex = 0;
        }

        /// <summary>The configurator given, with PKVersion set to the chosen version after OK.</summary>
        public ConfiguratorStruct Configurator
        {
            get { return m_oConfigurator; }
        }
    }
}
