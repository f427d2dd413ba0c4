using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Edits one price book (FormSelectPriceBook's Add and Edit): its name, backend name, dates (none: DateTime.MinValue) and whether it is
    /// for all clients or the default. OK saves it, through the application's data access or, without one, straight
    /// to the Centerpoint database, and closes with DialogResult.OK when the save succeeds.
    /// </summary>
    public class FormEditPriceBook : Form
    {
        private clsApplicationObject m_oAppObject;
        private string m_sCenterpointConnectionString;
        private clsPriceBook m_oPriceBook;
        private TextBox txtName;
        private TextBox txtBackendName;
        private DateTimePicker dtpStartDate;
        private DateTimePicker dtpEndDate;
        private CheckBox chkAvailableForAllClients;
        private CheckBox chkIsDefault;

        public FormEditPriceBook()
        {
            InitializeComponent();
        }

        public void Initialize(clsApplicationObject AppObject, Icon AppIcon, clsPriceBook PriceBookToEdit)
        {
            m_oAppObject = AppObject;
            Initialize(AppIcon, PriceBookToEdit);
        }

        public void Initialize(string CenterpointConnectionString, Icon AppIcon, clsPriceBook PriceBookToEdit)
        {
            m_sCenterpointConnectionString = CenterpointConnectionString;
            Initialize(AppIcon, PriceBookToEdit);
        }

        private void Initialize(Icon AppIcon, clsPriceBook PriceBookToEdit)
        {
            if (AppIcon != null)
            {
                Icon = AppIcon;
            }
            m_oPriceBook = PriceBookToEdit;
            txtName.Text = m_oPriceBook.Name;
            txtBackendName.Text = m_oPriceBook.BackendName;
            ShowDate(dtpStartDate, m_oPriceBook.StartDate);
            ShowDate(dtpEndDate, m_oPriceBook.EndDate);
            chkAvailableForAllClients.Checked = m_oPriceBook.AvailableForAllClients;
            chkIsDefault.Checked = m_oPriceBook.IsDefault;
        }

        /// <summary>
        /// DateTime.MinValue stands for "no date" (an open end date): the picker's box is then cleared and shows today.
        /// </summary>
        private static void ShowDate(DateTimePicker Picker, DateTime Value)
        {
            // Value first: setting it ticks the box.
            Picker.Value = Value != DateTime.MinValue ? Value : DateTime.Today;
            Picker.Checked = Value != DateTime.MinValue;
        }

        private static DateTime ReadDate(DateTimePicker Picker)
        {
            return Picker.Checked ? Picker.Value.Date : DateTime.MinValue;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            m_oPriceBook.Name = txtName.Text;
            m_oPriceBook.BackendName = txtBackendName.Text;
            m_oPriceBook.StartDate = ReadDate(dtpStartDate);
            m_oPriceBook.EndDate = ReadDate(dtpEndDate);
            m_oPriceBook.AvailableForAllClients = chkAvailableForAllClients.Checked;
            m_oPriceBook.IsDefault = chkIsDefault.Checked;

            bool bSaved = m_oAppObject != null
                ? m_oAppObject.DataAccess.SavePriceBook(m_oPriceBook)
                : clsPriceBookDataAccess.SavePriceBook(m_oPriceBook, m_sCenterpointConnectionString);
            if (bSaved)
            {
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        private void InitializeComponent()
        {
            txtName = new TextBox { Name = "txtName", Width = 260 };
            txtBackendName = new TextBox { Name = "txtBackendName", Width = 260 };
            dtpStartDate = new DateTimePicker { Name = "dtpStartDate", Format = DateTimePickerFormat.Short, ShowCheckBox = true };
            dtpEndDate = new DateTimePicker { Name = "dtpEndDate", Format = DateTimePickerFormat.Short, ShowCheckBox = true };
            chkAvailableForAllClients = new CheckBox { Name = "chkAvailableForAllClients", Text = "Available for all clients", AutoSize = true };
            chkIsDefault = new CheckBox { Name = "chkIsDefault", Text = "Default", AutoSize = true };

            TableLayoutPanel tlp = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true };
            tlp.Controls.Add(new Label { Text = "Name", AutoSize = true, Anchor = AnchorStyles.Left });
            tlp.Controls.Add(txtName);
            tlp.Controls.Add(new Label { Text = "Backend name", AutoSize = true, Anchor = AnchorStyles.Left });
            tlp.Controls.Add(txtBackendName);
            tlp.Controls.Add(new Label { Text = "Start date", AutoSize = true, Anchor = AnchorStyles.Left });
            tlp.Controls.Add(dtpStartDate);
            tlp.Controls.Add(new Label { Text = "End date", AutoSize = true, Anchor = AnchorStyles.Left });
            tlp.Controls.Add(dtpEndDate);
            tlp.Controls.Add(chkAvailableForAllClients);
            tlp.Controls.Add(chkIsDefault);

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel };
            Button btnOK = new Button { Name = "btnOK", Text = "OK" };
            btnOK.Click += btnOK_Click;
            pnlButtons.Controls.AddRange(new Control[] { btnCancel, btnOK });

            Controls.Add(tlp);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(400, 240);
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Name = "FormEditPriceBook";
            Text = "Edit Price Book";
        }
    }
}
