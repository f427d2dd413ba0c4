/*
 * Edits a CoreSettings object through a connection-string box, a script-path box with a Browse
 * dialog, and two import checkboxes. Assigning SourceCoreSettings copies its four values into the
 * controls. From then on, each TextChanged or CheckedChanged handler writes the control's value
 * straight back into the object, so edits apply immediately with no save step. ReadOnly enables or
 * disables all five input controls together, and both properties raise their change events only
 * when the value actually changes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    /// <summary>
    /// This control can wrap the edit UI functions for a <see cref="CoreSettings"/> object
    /// </summary>
    public partial class CoreSettingsControl : UserControl
    {
        #region Delegates

        #endregion

        #region Events

        /// <summary>
        /// This event is fired when <see cref="ReadOnly"/> has changed.
        /// </summary>
        public event EventHandler ReadOnlyStateChanged;

        /// <summary>
        /// This event is fired when <see cref="SourceCoreSettings"/> has changed.
        /// </summary>
        public event EventHandler SourceCoreSettingsChanged;


        #endregion

        #region Private

        /// <summary>
        /// While this is null, the controls keep whatever they show and edits are stored nowhere.
        /// </summary>
        CoreSettings oSourceCoreSettings = null;
        bool bReadOnly = false;

        #endregion

        #region Constructor

        /// <summary>
        /// Standard constructor, initializes the control.
        /// </summary>
        public CoreSettingsControl()
        {
            InitializeComponent();
        }

        #endregion

        #region Public

        public CoreSettings SourceCoreSettings
        {
            get
            {
                return oSourceCoreSettings;
            }
            set
            {
                // Re-assigning the current object does nothing, so the controls are not refreshed
                // from it.
                if (oSourceCoreSettings != value)
                {
                    oSourceCoreSettings = value;
                    OnSourceCoreSettingsChanged();
                }
            }
        }

        /// <summary>
        /// DefaultValue tells the forms designer that false is the default, so it is not
        /// serialized.
        /// </summary>
        [DefaultValue(false)]
        public bool ReadOnly
        {
            get
            {
                return bReadOnly;
            }
            set
            {
                if (bReadOnly != value)
                {
                    bReadOnly = value;
                    OnReadOnlyStateChanged();
                }
            }
        }

        #endregion

        #region Protected

        protected virtual void OnSourceCoreSettingsChanged()
        {
            // Where a value differs from what a control shows, assigning it runs that control's
            // change handler, which writes the same value back into the already assigned object. A
            // null value leaves the controls unchanged but still raises the event.
            if (SourceCoreSettings != null)
            {
                tbxParadigmPlusConnectionString.Text = SourceCoreSettings.ParadigmPlusDatabaseConnectionString;

                tbxTELDATORScriptFilePath.Text = SourceCoreSettings.LocalTELDATORScriptFilePath;
                cbxImportToDatabase.Checked = SourceCoreSettings.ImportScriptToDatabase;
                cbxImportToLocalFile.Checked = SourceCoreSettings.ImportScriptToLocalFile;
            }

            if (SourceCoreSettingsChanged != null)
            {
                SourceCoreSettingsChanged(this, new EventArgs());
            }
        }

        protected virtual void OnReadOnlyStateChanged()
        {
            // The labels and the group box stay enabled; only the five input controls follow
            // ReadOnly.
            tbxParadigmPlusConnectionString.Enabled = !ReadOnly;
            tbxTELDATORScriptFilePath.Enabled = !ReadOnly;
            btnTELDATORScriptFilePathBrowse.Enabled = !ReadOnly;
            cbxImportToDatabase.Enabled = !ReadOnly;
            cbxImportToLocalFile.Enabled = !ReadOnly;

            if (ReadOnlyStateChanged != null)
            {
                ReadOnlyStateChanged(this, new EventArgs());
            }
        }

        #endregion

        /// <summary>
        /// Runs on every text change, including each keystroke, so the object always holds the
        /// box's current text.
        /// </summary>
        private void tbxParadigmPlusConnectionString_TextChanged(object sender, EventArgs e)
        {
            if (SourceCoreSettings != null)
            {
                SourceCoreSettings.ParadigmPlusDatabaseConnectionString = tbxParadigmPlusConnectionString.Text;
            }
        }

        private void tbxTELDATORScriptFilePath_TextChanged(object sender, EventArgs e)
        {
            if (SourceCoreSettings != null)
            {
                SourceCoreSettings.LocalTELDATORScriptFilePath = tbxTELDATORScriptFilePath.Text;
            }
        }

        /// <summary>
        /// Checkbox handlers copy the state as soon as it changes; with no source assigned, the
        /// change is not kept.
        /// </summary>
        private void cbxImportToDatabase_CheckedChanged(object sender, EventArgs e)
        {
            if (SourceCoreSettings != null)
            {
                SourceCoreSettings.ImportScriptToDatabase = cbxImportToDatabase.Checked;
            }
        }

        private void cbxImportToLocalFile_CheckedChanged(object sender, EventArgs e)
        {
            if (SourceCoreSettings != null)
            {
                SourceCoreSettings.ImportScriptToLocalFile = cbxImportToLocalFile.Checked;
            }
        }

        /// <summary>
        /// The dialog is limited to .vb files by its designer settings and is shown modally with
        /// this control as its owner.
        /// </summary>
        private void btnTELDATORScriptFilePathBrowse_Click(object sender, EventArgs e)
        {
            // Cancel leaves the path unchanged. OK sets the text, which is written through by
            // tbxTELDATORScriptFilePath_TextChanged.
            if(ofdTELDATORClassesScript.ShowDialog(this) == DialogResult.OK)
            {
                tbxTELDATORScriptFilePath.Text = ofdTELDATORClassesScript.FileName;
            }
        }
    }
}
