// FormEditTranslations, opened from 009's Form1 (Tools/Translator menu): edits the translations of one translation
// table (Translator.GetTranslationTables) for one installed language through the server's
// LoadTranslationData/SaveTranslationData, and opens FormTranslationsImportExport for import and export.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.HelperClasses;

namespace ZALDETIA.AdministrativeUI
{
    public class FormEditTranslations : Form
    {
        private readonly clsApplicationObject m_oAppObject;
        private readonly ComboBox cboTable = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly ComboBox cboLanguage = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly DataGridView dgvTranslations = new DataGridView { AllowUserToAddRows = false, AllowUserToDeleteRows = false };
        /// <summary>
        /// The loaded data and the table and culture it came from. Save writes back to these even
        /// if the combo selections have changed since Load.
        /// </summary>
        private DataTable m_oData;
        private TranslationTables m_eLoadedTable;
        private CultureInfo m_oLoadedCulture;

        public FormEditTranslations(Icon icon, clsApplicationObject appObject)
        {
            m_oAppObject = appObject;
            Icon = icon;
            Text = AdministrativeUIresources.Strings.LanguageTranslations;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(760, 480);

            cboTable.SetBounds(8, 8, 220, 21);
            cboLanguage.SetBounds(236, 8, 220, 21);
            Button btnLoad = new Button { Text = "Load" };
            btnLoad.SetBounds(464, 6, 80, 25);
            dgvTranslations.SetBounds(8, 40, 744, 396);
            dgvTranslations.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            Button btnImport = new Button { Text = "Import...", Anchor = AnchorStyles.Bottom | AnchorStyles.Left };
            btnImport.SetBounds(8, 444, 90, 28);
            Button btnExport = new Button { Text = "Export...", Anchor = AnchorStyles.Bottom | AnchorStyles.Left };
            btnExport.SetBounds(104, 444, 90, 28);
            Button btnSave = new Button { Text = "Save", Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            btnSave.SetBounds(576, 444, 85, 28);
            Button btnClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            btnClose.SetBounds(667, 444, 85, 28);
            Controls.AddRange(new Control[] { cboTable, cboLanguage, btnLoad, dgvTranslations, btnImport, btnExport, btnSave, btnClose });
            CancelButton = btnClose;

            // The table list comes from Translator, and the first entry is selected when there is
            // one.
            foreach (TranslationTables table in Translator.GetTranslationTables())
                cboTable.Items.Add(table);
            if (cboTable.Items.Count > 0)
                cboTable.SelectedIndex = 0;
            foreach (CultureInfo culture in appObject.InstalledCultures)
                cboLanguage.Items.Add(culture);
            if (cboLanguage.Items.Count > 0)
                cboLanguage.SelectedIndex = 0;

            btnLoad.Click += delegate { LoadTranslations(); };
            btnSave.Click += delegate { SaveTranslations(); };
            btnImport.Click += delegate { ImportExport(true); };
            btnExport.Click += delegate { ImportExport(false); };
        }

        /// <summary>
        /// With no installed cultures the language combo is empty, and the message is shown. With
        /// no table selected, the method returns silently.
        /// </summary>
        private void LoadTranslations()
        {
            CultureInfo culture = cboLanguage.SelectedItem as CultureInfo;
            if (culture == null)
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.TheAreCurrentlyNoLocalesAvailableForTranslation, Text);
                return;
            }
            if (cboTable.SelectedItem == null)
                return;
            TranslationTables table = (TranslationTables)cboTable.SelectedItem;
            // The key column and translation columns are chosen for the table, and the table's
            // enum name is sent as the table name.
            DataSet data = m_oAppObject.RemoteDataAccessSQL.LoadTranslationData(table.ToString(), Translator.GetKeyColumnForTranslationTable(table),
                Translator.GetTranslationColumnsForTable(table), culture);
            // Only the first DataTable is used. A null or empty DataSet clears the grid.
            m_oData = data != null && data.Tables.Count > 0 ? data.Tables[0] : null;
            m_eLoadedTable = table;
            m_oLoadedCulture = culture;
            dgvTranslations.DataSource = m_oData;
        }

        private void SaveTranslations()
        {
            // Nothing is saved until something has been loaded.
            if (m_oData == null)
                return;
            // Commits the cell still being edited into the DataTable, so the last typed value is
            // included in the save.
            dgvTranslations.EndEdit();
            m_oAppObject.RemoteDataAccessSQL.SaveTranslationData(m_eLoadedTable.ToString(), m_oData, Translator.GetKeyColumnForTranslationTable(m_eLoadedTable),
                Translator.GetTranslationColumnsForTable(m_eLoadedTable), m_oLoadedCulture);
        }

        private void ImportExport(bool isImport)
        {
            // With no installed cultures the import/export dialog is not opened.
            if (m_oAppObject.InstalledCultures.Length == 0)
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.TheAreCurrentlyNoLocalesAvailableForTranslation, Text);
                return;
            }
            // The dialog gets its own list of the cultures and is disposed when it closes. The
            // grid is not reloaded here; only a new Load reads the server again.
            using (FormTranslationsImportExport form = new FormTranslationsImportExport(Translator.GetTranslationTables(),
                new List<CultureInfo>(m_oAppObject.InstalledCultures), isImport, Icon, m_oAppObject))
            {
                form.ShowDialog(this);
            }
        }
    }
}
