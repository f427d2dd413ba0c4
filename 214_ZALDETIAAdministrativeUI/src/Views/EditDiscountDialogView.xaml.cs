/*
 * WPF dialog code-behind that builds an EditDiscountViewModel from the client, ship, discount and
 * preset identifiers and binds it as the DataContext. Save writes only when the model reports
 * changes, and closing with unsaved changes asks the model whether to continue.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.AdministrativeUI.ViewModels;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.WPF;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.AdministrativeUI.Views
{
    /// <summary>
    /// Interaction logic for EditDiscountDialogView.xaml
    /// </summary>
    public partial class EditDiscountDialogView
    {
        /// <summary>
        /// Static, so InitializeComponent runs for only one instance at a time across all dialogs.
        /// </summary>
        private static object EditDiscountDialogViewLock = new object();
        private readonly EditDiscountViewModel m_oEditDiscountViewModel;

        /// <summary>
        /// Client-level overload: forwards Guid.Empty as ClientShipID.
        /// </summary>
        public EditDiscountDialogView(Icon icon, ARemoteDataAccessSQL RDA, Guid ClientID, bool AddNew, Guid DiscountID, Guid PresetID, float Discount)
            : this(icon, RDA, ClientID, Guid.Empty, AddNew, DiscountID, PresetID, Discount)
        {
        }

        public EditDiscountDialogView(Icon icon, ARemoteDataAccessSQL RDA, Guid ClientID, Guid ClientShipID, bool AddNew, Guid DiscountID, Guid PresetID, float Discount)
        {
            lock (EditDiscountDialogViewLock)
            {
                InitializeComponent();
            }
            m_oEditDiscountViewModel = new EditDiscountViewModel(ClientID, ClientShipID, DiscountID, PresetID, Discount, AddNew, RDA);
            DataContext = m_oEditDiscountViewModel;
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            if (m_oEditDiscountViewModel.IsDirty)
            {
                bool? oResult = m_oEditDiscountViewModel.CheckForUserSave();
                // Only an explicit false keeps the window open; true or null lets it close.
                if ((oResult.HasValue) && (!oResult.Value))
                {
                    e.Cancel = true;
                }
            }
        }

        private void Save_Click(object sender, RoutedEventArgs e)
        {
            if (m_oEditDiscountViewModel.IsDirty)
            {
                m_oEditDiscountViewModel.SaveDiscount();
            }
        }

        private void Cancel_Click(object sender, RoutedEventArgs e)
        {
            // In WPF, setting DialogResult closes a dialog, which raises Closing, so unsaved
            // changes still pass through Window_Closing.
            DialogResult = false;
        }
    }
}
