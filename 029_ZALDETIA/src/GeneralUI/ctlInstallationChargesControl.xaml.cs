/*
 * Shows installation charges in a WPF list view and lets the user add, edit, delete, copy, check
 * and override them, with the actions offered depending on the context passed to Initialize. Each
 * row is a ChargeBindingModel built from an InstallationCharge by GetChargeBindingModel, which
 * formats types, prices and quantities for display. m_oDataSource feeds the list, and
 * m_oDataSourceMap links each row back to the charge it shows. Initialize must run before anything
 * else: it stores the application object, reads permissions, sets the context, and loads
 * categories before charges. In client mode a per-client lock is taken when a client is picked and
 * released by RemoveLock, while column widths and override highlighting are recomputed on viewport
 * and layout changes.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Interaction logic for ctlInstallationChargesControl.xaml
    /// </summary>
    public partial class ctlInstallationChargesControl : UserControl
    {
        # region Member Variables

        /// <summary>
        /// Application object stored by Initialize; it supplies configuration, user permissions and
        /// remote data access, so every handler and helper here assumes Initialize has already run.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Quote read only on Quote-context paths: Initialize loads categories for its client, and
        /// the override dialog is opened with that client.
        /// </summary>
        private clsQuotation m_oQuote;

        /// <summary>
        /// Links each row model in m_oDataSource to the charge it displays. Rows are added to and
        /// removed from both collections together, and handlers index this map with the selected
        /// row, so a row present in the list but missing here would make the lookup throw
        /// KeyNotFoundException.
        /// </summary>
        private Dictionary<ChargeBindingModel, InstallationCharge> m_oDataSourceMap = new Dictionary<ChargeBindingModel, InstallationCharge>();
        /// <summary>
        /// Rows bound as the list's ItemsSource; the sorting and grouping set in Initialize apply
        /// to the default collection view of this collection.
        /// </summary>
        private System.Collections.ObjectModel.ObservableCollection<ChargeBindingModel> m_oDataSource = new System.Collections.ObjectModel.ObservableCollection<ChargeBindingModel>();

        /// <summary>
        /// Categories for the current client. GetChargeBindingModel only fills a row when this is
        /// non-empty, so it must be loaded before any charge is turned into a row.
        /// </summary>
        private InstallationCategoryList m_oInstallCategories = null;
        private InstallationChargeControlContext m_eContolContext;
        private NameGUIDList m_oClients = null;
        /// <summary>
        /// Lock held on the selected client's charges; it is replaced when another client is locked
        /// and released by RemoveLock. It stays null until a client has been locked.
        /// </summary>
        private Lock m_oLock = null;
        /// <summary>
        /// Index of the last client whose lock was obtained; used to put the combo back when a lock
        /// is refused. -1 means no client has been locked yet.
        /// </summary>
        private int m_iClientSelectedIndex = -1;

        /// <summary>
        /// The first flag comes from configuration and is true whenever metric units are not
        /// configured. The second is the unit system shown to the user, and the third is true only
        /// in Quote context when the two differ; it gates GetConvertedPrice.
        /// </summary>
        private bool m_bChargeUsesImperialUnits;
        private bool m_bUseImperialUnits;
        private bool m_bUnitConversionRequired;
        /// <summary>
        /// Set from the AllowNonInvoicedInstallCharges permission in Initialize.
        /// </summary>
        private bool m_bNonInvoiceableAvailable;
        private bool m_bUserCanEditDealerPrice;
        private bool m_bCanOverrideInstallPricing;

        /// <summary>
        /// Private dependency property that UserControl_Loaded binds to the list's
        /// ScrollViewer.ViewportWidth; its changes reach OnPropertyChanged, which resizes the
        /// flexible columns. It is registered without metadata, so it starts at 0, a value
        /// ResizeInstallCharge ignores.
        /// </summary>
        private static DependencyProperty GridViewportWidthProperty =
            DependencyProperty.Register("GridViewportWidth", typeof(double), typeof(ctlInstallationChargesControl));

        #endregion

        #region Delegate & Events

        public delegate void CheckChangedEventHandler();
        /// <summary>
        /// Raised with no arguments after any checkbox change, whether from a row, a group header
        /// or select all/none; handlers read CheckedInstallationCategories to get the checked
        /// result.
        /// </summary>
        public event CheckChangedEventHandler ChargeCheckChangedEvent;

        /// <summary>
        /// ValueOverride receives the new charge after an override, or the restored original after
        /// an override is removed.
        /// </summary>
        public Action<InstallationCharge> ValueOverride;
        /// <summary>
        /// ChargeDeleted receives the Charge behind a row added by AddCharge when that row is
        /// deleted.
        /// </summary>
        public Action<Charge> ChargeDeleted;
        /// <summary>
        /// Closed is invoked when the only client in the list cannot be locked.
        /// </summary>
        public Action Closed;

        #endregion

        #region Constructors

        /// <summary>
        /// The default layout hides the row checkboxes and select all/none, and shows
        /// expand/collapse, the client picker and the toolbar.
        /// </summary>
        public ctlInstallationChargesControl()
            : this(Visibility.Collapsed, Visibility.Collapsed, Visibility.Visible, Visibility.Visible, Visibility.Visible)
        {
        }

        public ctlInstallationChargesControl(Visibility showCheckBox, Visibility showSelectAll, Visibility showExpandAll, Visibility showClient, Visibility showToolBar)
        {
            // Must come first so the named XAML elements exist before any of them are touched.
            InitializeComponent();

            this.ClientID = Guid.Empty;
            this.CheckBoxVisibility = showCheckBox;
            this.SelectAllVisibility = showSelectAll;
            this.ExpandAllVisibility = showExpandAll;
            this.ClientVisibility = showClient;
            this.ToolBarVisibility = showToolBar;
            // The visibility properties are plain properties read by the XAML bindings through
            // this DataContext, so they are assigned before it is set and the first binding pass
            // sees them.
            this.DataContext = this;
        }

        #endregion

        #region Public Methods

        #region Getter/Setter for properties

        /// <summary>
        /// ParentForm owns the Windows Forms category dialog, while ParentWindow owns the WPF
        /// dialogs and is widened after edits; either may be null.
        /// </summary>
        public System.Windows.Forms.Form ParentForm { get; set; }
        public Window ParentWindow { get; set; }
        public Guid ClientID { get; set; }
        /// <summary>
        /// Built anew on every read from the rows currently checked; see
        /// GetCheckedInstallationCategoryList.
        /// </summary>
        public InstallationCategoryList CheckedInstallationCategories { get { return this.GetCheckedInstallationCategoryList(); } }
        public bool UserCanEditCharges { get; private set; }
        public Visibility CheckBoxVisibility { get; set; }
        public Visibility SelectAllVisibility { get; set; }
        public Visibility ExpandAllVisibility { get; set; }
        public Visibility ClientVisibility { get; set; }
        public Visibility ToolBarVisibility { get; set; }
        /// <summary>
        /// The grid bar shows when any of the client picker, expand/collapse or select all/none is
        /// visible, and collapses only when all three are hidden.
        /// </summary>
        public Visibility GridBarVisibility
        {
            get
            {
                if (this.ClientVisibility == Visibility.Visible ||
                    this.ExpandAllVisibility == Visibility.Visible ||
                    this.SelectAllVisibility == Visibility.Visible)
                {
                    return Visibility.Visible;
                }

                return Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Set to true after a successful add, edit, delete, copy, category change, override or
        /// override removal; nothing in this control sets it back to false.
        /// </summary>
        public bool HasDataChanged { get; private set; }

        #endregion

        /// <summary>
        /// Sets up the control for one of three contexts, and the order of steps matters. The
        /// application object is stored first because ApplyStyle, SetControlContext and
        /// LoadControlText read it, and SetControlContext fixes the unit flags before any row is
        /// formatted. Categories are loaded before charges so rows can be named. Quote context
        /// loads categories only, from local storage, and leaves the rows to AddInstallCharge,
        /// AddInstallChargeWithOverride and AddCharge.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, InstallationChargeControlContext controlContext, clsQuotation quote)
        {
            this.m_oAppObject = appObject;
            this.m_oQuote = quote;
            // Charges count as imperial whenever the configuration does not say they use metric
            // units.
            this.m_bChargeUsesImperialUnits = !this.m_oAppObject.AppConfig.InstallationChargesUseMetricUnits;
            this.m_bNonInvoiceableAvailable = this.m_oAppObject.User.ValidateSecurity("AllowNonInvoicedInstallCharges");
            // Users whose context is not DCP may always edit dealer pricing; DCP users need the
            // CanEditInstallChargeDealerPricing permission. LoadClients uses this flag to decide
            // whether the dealer columns are removed.
            this.m_bUserCanEditDealerPrice = this.m_oAppObject.User.UserContext != UserContexts.DCP ? true : this.m_oAppObject.User.ValidateSecurity("CanEditInstallChargeDealerPricing");
            this.UserCanEditCharges = this.m_oAppObject.User.ValidateSecurity("CanEditInstallationConfiguration");
            this.m_bCanOverrideInstallPricing = this.m_oAppObject.User.ValidateSecurity("CanOverrideInstallPricing");

            this.ApplyStyle();
            this.SetControlContext(controlContext);
            this.LoadControlText();

            if (controlContext == InstallationChargeControlContext.Normal)
            {
                this.LoadInstallCategories(Guid.Empty);
                this.LoadInstallCharges(Guid.Empty);
            }
            else if (controlContext == InstallationChargeControlContext.Quote)
            {
                this.LoadInstallCategories(m_oQuote.ClientID, true);
            }
            else if (controlContext == InstallationChargeControlContext.Client)
            {
                // Client context uses whatever ClientID the host set before calling Initialize;
                // the constructor leaves it at Guid.Empty.
                this.LoadInstallCategories(this.ClientID);
                this.LoadInstallCharges(this.ClientID);
            }

            // Called again because the call inside SetControlContext ran before categories were
            // loaded, while Add could not yet be enabled.
            this.UpdateToolStripButtons();
            // Bound after the rows are loaded; later additions and removals reach the list through
            // the observable collection.
            this.lvInstallationCharges.ItemsSource = this.m_oDataSource;

            // Outside Quote context the category, quantity and dealer quantity columns are
            // removed, and rows are instead grouped under category headers and sorted by category,
            // then by charge name. In Quote context no sort is applied, so rows keep insertion
            // order and keep a category column.
            if (controlContext != InstallationChargeControlContext.Quote)
            {
                GridViewColumnCollection columns = ((GridView)this.lvInstallationCharges.View).Columns;
                columns.Remove(this.colCategory);
                columns.Remove(this.colQuantity);
                columns.Remove(this.colDealerQuantity);

                ICollectionView collectionView = System.Windows.Data.CollectionViewSource.GetDefaultView(this.m_oDataSource);
                collectionView.SortDescriptions.Add(new SortDescription("Category", ListSortDirection.Ascending));
                collectionView.SortDescriptions.Add(new SortDescription("ChargeName", ListSortDirection.Ascending));
                collectionView.GroupDescriptions.Add(new PropertyGroupDescription("Category"));
            }

            // Runs last so its column removals and client-picker visibility override what
            // SetControlContext set. In Normal context with LabelClient it also fills the client
            // combo, and a selection there triggers locking and loading.
            this.LoadClients();
        }

        /// <summary>
        /// Adds an install charge. Used for quote editor to add an install charge.
        /// </summary>
        /// <param name="installCharge"></param>
        public void AddInstallCharge(InstallationCharge installCharge)
        {
            // Needs categories loaded by Initialize, or the row model comes back with default
            // values. Dictionary.Add throws if this model is already a key.
            ChargeBindingModel chargeBindingModel = this.GetChargeBindingModel(installCharge);
            m_oDataSourceMap.Add(chargeBindingModel, installCharge);
            this.m_oDataSource.Add(chargeBindingModel);
        }

        /// <summary>
        /// Adds an install charge with override. Used for quote editor.
        /// </summary>
        /// <param name="installCharge"></param>
        /// <param name="overrideInstallCharge"></param>
        public void AddInstallChargeWithOverride(InstallationCharge installCharge, InstallationCharge overrideInstallCharge)
        {
            // The row displays the override charge and is mapped to it, while
            // OriginalInstallationCharge keeps the base charge. That lets
            // UpdateBackgroundForOverride highlight the row and lets the remove-override button
            // restore the base charge.
            ChargeBindingModel chargeBindingModel = this.GetChargeBindingModel(overrideInstallCharge);
            chargeBindingModel.OriginalInstallationCharge = installCharge;
            // A non-empty original category name replaces the name looked up from the category
            // list.
            if (!string.IsNullOrEmpty(overrideInstallCharge.OriginalCategoryName))
            {
                chargeBindingModel.Category = overrideInstallCharge.OriginalCategoryName;
            }

            m_oDataSourceMap.Add(chargeBindingModel, overrideInstallCharge);
            this.m_oDataSource.Add(chargeBindingModel);
            this.UpdateBackgroundForOverride();
        }

        /// <summary>
        /// Adds an install charge. Used for quote editor to add an install charge.
        /// </summary>
        /// <param name="charge"></param>
        public void AddCharge(Charge charge)
        {
            // Wraps a plain Charge in a new InstallationCharge through UpdateOverrideValue and
            // copies its ID across. Keeping the Charge in OriginalCharge marks the row as an added
            // charge: UpdateToolStripButtons then disables overriding and may offer Delete Charge,
            // and btnDeleteCharge_Click passes that Charge to ChargeDeleted.
            InstallationCharge installCharge = new InstallationCharge();
            installCharge.UpdateOverrideValue(charge);
            installCharge.ChargeID = charge.ChargeID;
            ChargeBindingModel chargeBindingModel = this.GetChargeBindingModel(installCharge);
            chargeBindingModel.OriginalCharge = charge;
            // The name is taken from the Charge, replacing whatever GetChargeBindingModel copied
            // from the wrapper.
            chargeBindingModel.ChargeName = charge.ChargeName;
            if (!string.IsNullOrEmpty(charge.OriginalCategoryName))
            {
                chargeBindingModel.Category = charge.OriginalCategoryName;
            }

            m_oDataSourceMap.Add(chargeBindingModel, installCharge);
            this.m_oDataSource.Add(chargeBindingModel);
        }

        /// <summary>
        /// Removes an install charge. Used for quote editor to remove an install charge.
        /// </summary>
        /// <param name="installCharge"></param>
        public void RemoveInstallCharge(InstallationCharge installCharge)
        {
            // Removes only the first row with the same ChargeID and does nothing when there is
            // none. It raises no event and leaves HasDataChanged unchanged.
            this.DeleteChargeFromGrid(installCharge);
        }

        /// <summary>
        /// Remove lock
        /// </summary>
        public void RemoveLock()
        {
            // Releases the lock currently held for the selected client; m_oLock is still null if
            // no client was ever locked.
            InstallationChargeHelper.RemoveLock(m_oAppObject, this.m_oLock);
        }
        #endregion

        #region Event Handlers

        #region ToolBar
        private void btnAdd_Click(object sender, RoutedEventArgs e)
        {
            // Opens the edit dialog on a new, empty charge. On OK the whole list is reloaded
            // through the helper rather than adding the dialog's charge directly.
            FormEditinstallationCharge frm = new FormEditinstallationCharge(this.m_oAppObject, this.m_oInstallCategories, this.m_bUseImperialUnits, this.ClientID);
            frm.Charge = new InstallationCharge();
            frm.Initialize(this.m_eContolContext);
            frm.Owner = this.ParentWindow;
            bool? result = frm.ShowDialog();
            if (result == true)
            {
                // The reload uses the client chosen in the combo when the picker is shown and has
                // a selection; otherwise the helper receives a null client.
                Guid? clientID = null;
                if (this.ClientVisibility == Visibility.Visible && cboClients.SelectedIndex >= 0)
                {
                    NameGUID item = this.cboClients.SelectedItem as NameGUID;
                    clientID = item.ID;
                }

                this.LoadInstallCharges(clientID);
                this.UpdateToolStripButtons();
                if (this.ParentWindow != null)
                {
                    // Widens the parent window by one unit after each successful add; nothing here
                    // narrows it again, so repeated adds accumulate.
                    this.ParentWindow.Width = this.ParentWindow.Width + 1;
                }
                this.HasDataChanged = true;
            }
        }

        private void btnEdit_Click(object sender, RoutedEventArgs e)
        {
            FormEditinstallationCharge frm = new FormEditinstallationCharge(this.m_oAppObject, this.m_oInstallCategories, this.m_bUseImperialUnits, this.ClientID);
            // The dialog gets the mapped charge instance itself, not a clone as in
            // btnOverrides_Click. After OK every row is rebuilt by the reload, so the selected row
            // model is replaced.
            ChargeBindingModel chargeBindingModel = this.lvInstallationCharges.SelectedItem as ChargeBindingModel;

            if (chargeBindingModel != null)
            {
                frm.Owner = this.ParentWindow;
                frm.Charge = m_oDataSourceMap[chargeBindingModel];
                frm.Initialize(this.m_eContolContext);
                bool? result = frm.ShowDialog();
                if (result == true)
                {
                    Guid? clientID = null;
                    if (this.ClientVisibility == Visibility.Visible && cboClients.SelectedIndex >= 0)
                    {
                        NameGUID item = this.cboClients.SelectedItem as NameGUID;
                        clientID = item.ID;
                    }

                    this.LoadInstallCharges(clientID);
                    if (this.ParentWindow != null)
                    {
                        this.ParentWindow.Width = this.ParentWindow.Width + 1;
                    }
                    this.HasDataChanged = true;
                }
            }
        }

        private void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            // The confirmation text includes the number of selected rows and the configured charge
            // label in lower case; only the Yes button proceeds.
            if (this.lvInstallationCharges.SelectedItems.Count > 0)
            {
                string message = string.Format(string.Format(GeneralUIResources.Strings.AreYouSureYouWantToDeleteTheSelectedInstallationCharges,
                    this.lvInstallationCharges.SelectedItems.Count, this.m_oAppObject.AppConfig.InstallationChargeLabel.ToLower()));

                FENMEROMessageBox messageBox = new FENMEROMessageBox();
                messageBox.Icon = StandardMessageBoxIcons.Question;
                messageBox.FormIcon = this.m_oAppObject.AppConfig.ApplicationIconActual;
                messageBox.AddButton(new FENMEROMessageBoxButton { IsCancelButton = false, Text = GeneralUIResources.Strings.Yes, Value = "Yes" });
                messageBox.AddButton(new FENMEROMessageBoxButton { IsCancelButton = true, Text = GeneralUIResources.Strings.Cancel, Value = "Cancel" });
                messageBox.Text = message;
                messageBox.Caption = GeneralUIResources.Strings.ConfirmDeletion;
                // The message box returns the Value of the clicked button, so the comparison below
                // is with the string "Yes".
                string dialogResult = messageBox.Show();

                if (dialogResult == "Yes")
                {
                    // Selected rows are copied first because removing a row from m_oDataSource
                    // also drops it from SelectedItems, which would change the collection while it
                    // is being enumerated.
                    List<ChargeBindingModel> chargeBindingModels = new List<ChargeBindingModel>();

                    foreach (ChargeBindingModel chargeBindingModel in this.lvInstallationCharges.SelectedItems)
                    {
                        chargeBindingModels.Add(chargeBindingModel);
                    }

                    InstallationChargeList charges = new InstallationChargeList();

                    // Each charge is read from the map before its row is removed, because
                    // DeleteChargeFromGrid also removes the map entry.
                    foreach (ChargeBindingModel chargeBindingModel in chargeBindingModels)
                    {
                        charges.Add(m_oDataSourceMap[chargeBindingModel]);
                        this.DeleteChargeFromGrid(m_oDataSourceMap[chargeBindingModel]);
                    }

                    // Manufacturer users delete through the SQL data access and all other users
                    // through the other remote access. The rows are already gone from the grid
                    // before this call, so if it throws they are not put back.
                    if (this.m_oAppObject.User.Manufacturer)
                    {
                        this.m_oAppObject.RemoteDataAccessSQL.DeleteInstallationCharges(charges);
                    }
                    else
                    {
                        this.m_oAppObject.RemoteDataAccess.DeleteInstallationCharges(charges);
                    }

                    this.UpdateToolStripButtons();
                    this.HasDataChanged = true;
                }
            }
        }

        private void btnCopy_Click(object sender, RoutedEventArgs e)
        {
            // Gives the copy dialog the client list, the source client and the rows in
            // m_oDataSource order; HasDataChanged is set only if the dialog reports that it
            // copied.
            FormCopyInstallationCharges frm = new FormCopyInstallationCharges();
            frm.Owner = this.ParentWindow;
            frm.Clients = this.m_oClients;
            frm.SourceClient = this.ClientID;
            frm.Initialize(m_oAppObject, this.m_oInstallCategories, this.GetInstallationCharges());
            frm.ShowDialog();

            if (frm.HasCopied)
            {
                this.HasDataChanged = true;
            }
        }

        private void btnCategory_Click(object sender, RoutedEventArgs e)
        {
            // This is a Windows Forms dialog, so it is owned by ParentForm rather than
            // ParentWindow. After OK, categories are reloaded before charges because row text
            // depends on them. With no client selected the reload uses Guid.Empty, whereas add and
            // edit pass null.
            FormSetupInstallationCategories frmSetupCategories = new FormSetupInstallationCategories();
            frmSetupCategories.Initialize(this.m_oInstallCategories, this.m_oAppObject, this.ClientID);
            if (frmSetupCategories.ShowDialog(this.ParentForm) == System.Windows.Forms.DialogResult.OK)
            {
                Guid? clientID = null;
                if (this.ClientVisibility == Visibility.Visible && cboClients.SelectedIndex >= 0)
                {
                    NameGUID item = this.cboClients.SelectedItem as NameGUID;
                    clientID = item.ID;
                }
                else
                {
                    clientID = Guid.Empty;
                }

                this.LoadInstallCategories(clientID);
                this.LoadInstallCharges(clientID);
                this.UpdateToolStripButtons();
                this.HasDataChanged = true;
            }
        }
        #endregion

        #region Grid Buttons

        private void btnOverrides_Click(object sender, RoutedEventArgs e)
        {
            // Edits a clone of the row's current charge, so cancelling leaves the mapped charge
            // untouched; the dialog is opened with the quote's client.
            FormEditinstallationCharge frm = new FormEditinstallationCharge(this.m_oAppObject, this.m_oInstallCategories, this.m_bUseImperialUnits, this.m_oQuote.ClientID);
            ChargeBindingModel chargeBindingModel = this.lvInstallationCharges.SelectedItem as ChargeBindingModel;

            if (chargeBindingModel != null)
            {
                var originalInstallCharge = chargeBindingModel.OriginalInstallationCharge;
                var currentInstallCharge = m_oDataSourceMap[chargeBindingModel];

                frm.Owner = this.ParentWindow;
                frm.Charge = currentInstallCharge.Clone();
                frm.IsUsedForOverride = true;
                frm.Initialize(this.m_eContolContext);
                bool? result = frm.ShowDialog();
                if (result == true)
                {
                    // The charge returned by the dialog becomes the selected row's charge.
                    this.m_oDataSourceMap[chargeBindingModel] = frm.Charge;

                    ChargeBindingModel chargeBindingModelGUI = this.GetChargeBindingModel(frm.Charge);
                    // Refreshes the display fields of the first row model with the same ChargeID,
                    // normally the selected row itself; category and background are left alone
                    // here.
                    foreach (ChargeBindingModel dataSource in m_oDataSourceMap.Keys)
                    {
                        if (dataSource.ChargeID == currentInstallCharge.ChargeID)
                        {
                            dataSource.ChargeName = chargeBindingModelGUI.ChargeName;
                            dataSource.ChargeType = chargeBindingModelGUI.ChargeType;
                            dataSource.CustomerPricePercent = chargeBindingModelGUI.CustomerPricePercent;
                            dataSource.CustomerType = chargeBindingModelGUI.CustomerType;
                            dataSource.CustomerQuantity = chargeBindingModelGUI.CustomerQuantity;
                            dataSource.DealerPricePercent = chargeBindingModelGUI.DealerPricePercent;
                            dataSource.DealerType = chargeBindingModelGUI.DealerType;
                            dataSource.DealerQuantity = chargeBindingModelGUI.DealerQuantity;

                            // OriginalInstallationCharge keeps the base value across repeated
                            // overrides. On the first override, the charge shown before editing
                            // becomes the original; later overrides keep that first value.
                            // Example: base B, then override O1, then O2 leaves the original at B.
                            if (originalInstallCharge != null)
                            {
                                dataSource.OriginalInstallationCharge = originalInstallCharge;
                            }
                            else
                            {
                                dataSource.OriginalInstallationCharge = currentInstallCharge;
                            }
                            break;
                        }
                    }

                    // The host receives the new mapped charge.
                    if (this.ValueOverride != null)
                    {
                        this.ValueOverride(m_oDataSourceMap[chargeBindingModel]);
                    }

                    this.UpdateToolStripButtons();
                    this.UpdateBackgroundForOverride();
                    this.HasDataChanged = true;
                }
            }
        }

        private void btnRemoveOverrides_Click(object sender, RoutedEventArgs e)
        {
            ChargeBindingModel chargeBindingModel = this.lvInstallationCharges.SelectedItem as ChargeBindingModel;

            // Proceeds only for a selected row that has an original charge, and only after the
            // user answers Yes.
            if (chargeBindingModel != null && chargeBindingModel.OriginalInstallationCharge != null && MessageBox.Show(GeneralUIResources.Strings.RemoveOverrideMsg, GeneralUIResources.Strings.RemoveOverrideTitle, MessageBoxButton.YesNo) == MessageBoxResult.Yes)
            {
                // The original charge is saved through the helper before the row is rebuilt from
                // it.
                InstallationChargeHelper.SaveInstallationCharge(this.m_oAppObject, chargeBindingModel.OriginalInstallationCharge);
                ChargeBindingModel chargeBindingModelGUI = this.GetChargeBindingModel(chargeBindingModel.OriginalInstallationCharge);
                // Hidden at once because the rebuilt row has no original charge and so cannot be
                // reverted again.
                this.btnRemoveOverrides.Visibility = System.Windows.Visibility.Collapsed;

                if (this.ValueOverride != null)
                {
                    this.ValueOverride(chargeBindingModel.OriginalInstallationCharge);
                }

                // The old row is replaced by a new model built from the original charge. That
                // model has no OriginalInstallationCharge, so it is no longer highlighted. Because
                // Quote context has no sort description, the new row is appended at the end of the
                // list.
                this.m_oDataSource.Remove(chargeBindingModel);
                this.m_oDataSourceMap.Remove(chargeBindingModel);
                this.m_oDataSource.Add(chargeBindingModelGUI);
                this.m_oDataSourceMap.Add(chargeBindingModelGUI, chargeBindingModel.OriginalInstallationCharge);
                this.UpdateToolStripButtons();
                this.HasDataChanged = true;
            }
        }

        private void btnDeleteCharge_Click(object sender, RoutedEventArgs e)
        {
            // The button is only shown when exactly one row is selected, so the count in the
            // message is normally one; the row itself is looked up after the user confirms.
            if (MessageBox.Show(string.Format(string.Format(GeneralUIResources.Strings.AreYouSureYouWantToDeleteTheSelectedInstallationCharges, this.lvInstallationCharges.SelectedItems.Count, this.m_oAppObject.AppConfig.InstallationChargeLabel.ToLower())), GeneralUIResources.Strings.ConfirmDeletion, MessageBoxButton.OKCancel, MessageBoxImage.Hand) == MessageBoxResult.OK)
            {
                ChargeBindingModel chargeBindingModel = this.lvInstallationCharges.SelectedItem as ChargeBindingModel;
                if (chargeBindingModel == null)
                {
                    return;
                }

                this.DeleteChargeFromGrid(m_oDataSourceMap[chargeBindingModel]);

                if (this.ChargeDeleted != null)
                {
                    // OriginalCharge is set only by AddCharge, and this button is shown only for
                    // rows where it is set.
                    this.ChargeDeleted(chargeBindingModel.OriginalCharge);
                }

                this.UpdateToolStripButtons();
                this.HasDataChanged = true;
            }
        }

        #endregion

        #region GridBar
        private void btnExpandAll_Click(object sender, RoutedEventArgs e)
        {
            // Expands or collapses every group Expander found in the list.
            this.ExpandAll(true);
        }

        private void btnCollapseAll_Click(object sender, RoutedEventArgs e)
        {
            this.ExpandAll(false);
        }

        private void cboClients_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Takes the new client's lock before releasing the old one, so a refused lock leaves
            // the previous client's lock in place.
            if (cboClients.SelectedItem != null && cboClients.SelectedItem is NameGUID)
            {
                NameGUID item = this.cboClients.SelectedItem as NameGUID;

                Lock newLock = InstallationChargeHelper.AddClientLock(LockTypes.InstallationChargeClient, this.m_oAppObject, item.ID);

                if (newLock == null)
                {
                    MessageBox.Show(
                        GeneralUIResources.Strings.TheseCharegesAreCurrentlyBeingEditedByAnotherUserPleaseTryAgainAfterTheUserIsDoneEditing,
                        string.Format(GeneralUIResources.Strings.InstallationChargeManagement, this.m_oAppObject.AppConfig.InstallationChargeLabel.ToTitleCase()),
                        MessageBoxButton.OK);

                    // With a single client and a Closed handler, the host is asked to close
                    // because there is nothing else to pick. Otherwise the previous selection is
                    // restored; setting SelectedIndex raises this handler again. At -1 the
                    // selected item is null and nothing happens; otherwise the previous client is
                    // locked and loaded again.
                    if (this.cboClients.Items.Count == 1 && this.Closed != null)
                    {
                        this.Closed();
                    }
                    else
                    {
                        this.cboClients.SelectedIndex = this.m_iClientSelectedIndex;
                    }

                    return;
                }

                // m_oLock is null here on the first successful selection.
                InstallationChargeHelper.RemoveLock(this.m_oAppObject, this.m_oLock);
                this.m_oLock = newLock;
                this.ClientID = item.ID;
                this.m_iClientSelectedIndex = cboClients.SelectedIndex;

                // Categories are loaded before charges because GetChargeBindingModel needs them to
                // build the rows.
                this.LoadInstallCategories(item.ID);
                this.LoadInstallCharges(item.ID);
                this.UpdateToolStripButtons();
            }
        }

        private void chkGroup_Checked(object sender, RoutedEventArgs e)
        {
            CheckBox chk = sender as CheckBox;

            // The group header's Tag holds the category name, and every row in that category is
            // checked. ToList is needed because ForEach exists on List<T>, not on the observable
            // collection.
            string groupName = chk.Tag.ToString();

            if (!string.IsNullOrEmpty(groupName))
            {
                this.m_oDataSource.Where(c => c.Category == groupName).ToList().ForEach(c => c.IsChecked = true);
            }

            this.FireInstallationChargeCheckChanged();
        }

        private void chkGroup_Unchecked(object sender, RoutedEventArgs e)
        {
            CheckBox chk = sender as CheckBox;

            // Mirror of chkGroup_Checked: every row of the tagged category is unchecked.
            string groupName = chk.Tag.ToString();

            if (!string.IsNullOrEmpty(groupName))
            {
                this.m_oDataSource.Where(c => c.Category == groupName).ToList().ForEach(c => c.IsChecked = false);
            }

            this.FireInstallationChargeCheckChanged();
        }

        /// <summary>
        /// Checking a row does not check its group header, even when every row in the group is now
        /// checked.
        /// </summary>
        private void chkCharge_Checked(object sender, RoutedEventArgs e)
        {
            this.FireInstallationChargeCheckChanged();
        }

        private void chkCharge_Unchecked(object sender, RoutedEventArgs e)
        {
            // The row checkbox's Tag is its row model. Each checkbox whose Tag text equals the
            // row's category, such as its group header, is unchecked with chkGroup_Unchecked
            // detached. Without that, unchecking the header would in turn uncheck every other row
            // of the category.
            ChargeBindingModel chargeBindingModel = (sender as CheckBox).Tag as ChargeBindingModel;
            if (chargeBindingModel != null)
            {
                foreach (CheckBox checkbox in ChargeBindingHelper.GetChildObjects<CheckBox>(this.lvInstallationCharges))
                {
                    if (checkbox.Tag.ToString() == chargeBindingModel.Category)
                    {
                        checkbox.Unchecked -= this.chkGroup_Unchecked;
                        checkbox.IsChecked = false;
                        checkbox.Unchecked += this.chkGroup_Unchecked;
                    }
                }
            }

            this.FireInstallationChargeCheckChanged();
        }

        private void btnSelectAll_Click(object sender, RoutedEventArgs e)
        {
            // Sets every checkbox in the list, group headers included; the header handlers then
            // also set the rows of their categories, and the check-changed event is raised once
            // more at the end.
            this.SelectedAllItems(true);
            this.FireInstallationChargeCheckChanged();
        }

        private void btnSelectNone_Click(object sender, RoutedEventArgs e)
        {
            this.SelectedAllItems(false);
            this.FireInstallationChargeCheckChanged();
        }
        #endregion

        /// <summary>
        /// Selection decides which toolbar and override buttons are enabled or shown.
        /// </summary>
        private void lvInstallationCharges_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            this.UpdateToolStripButtons();
        }

        private void lvInstallationCharges_LayoutUpdated(object sender, EventArgs e)
        {
            // Runs on every layout pass of the list, so the override highlight is re-evaluated for
            // whatever row borders exist after each layout.
            this.UpdateBackgroundForOverride();
        }

        private void ToolBarOption_Loaded(object sender, RoutedEventArgs e)
        {
            ToolBar toolBar = sender as ToolBar;

            // Looks up the OverflowGrid and MainPanelBorder parts by name in the toolbar's
            // template, hides the overflow area and removes the panel margin. A part the template
            // does not contain is skipped.
            var overflowGrid = toolBar.Template.FindName("OverflowGrid", toolBar) as FrameworkElement;
            if (overflowGrid != null)
            {
                overflowGrid.Visibility = Visibility.Collapsed;
            }

            var mainPanelBorder = toolBar.Template.FindName("MainPanelBorder", toolBar) as FrameworkElement;
            if (mainPanelBorder != null)
            {
                mainPanelBorder.Margin = new Thickness(0);
            }
        }

        #region UserControl
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Binds the scroll viewer's ViewportWidth one way to GridViewportWidthProperty, so
            // every viewport width change reaches OnPropertyChanged and resizes the name and
            // category columns. Without a scroll viewer the property stays 0, and the direct
            // resize below returns at once.
            ScrollViewer viewer = ChargeBindingHelper.GetScrollViewerForListView(this.lvInstallationCharges);

            if (viewer != null)
            {
                Binding b = new Binding();
                b.Source = viewer;
                b.Path = new PropertyPath(ScrollViewer.ViewportWidthProperty);
                b.Mode = BindingMode.OneWay;

                BindingOperations.SetBinding(this, ctlInstallationChargesControl.GridViewportWidthProperty, b);
            }

            this.ResizeInstallCharge();

            // Wires the handlers of group header checkboxes named chkGroup that exist when the
            // control loads; only the ones found at this moment receive them.
            foreach (CheckBox chk in ChargeBindingHelper.GetChildObjects<CheckBox>(this.lvInstallationCharges))
            {
                if (chk.Name == "chkGroup")
                {
                    chk.Checked += this.chkGroup_Checked;
                    chk.Unchecked += this.chkGroup_Unchecked;
                }
            }
        }
        #endregion
        #endregion

        #region Private Methods

        private double GridViewportWidth
        {
            get { return (double)GetValue(GridViewportWidthProperty); }
        }

        /// <summary>
        /// Called for every dependency property change on the control; only a change of the
        /// viewport width triggers a resize.
        /// </summary>
        protected override void OnPropertyChanged(DependencyPropertyChangedEventArgs e)
        {
            base.OnPropertyChanged(e);

            if (e.Property == ctlInstallationChargesControl.GridViewportWidthProperty)
            {
                this.ResizeInstallCharge();
            }
        }

        /// <summary>
        /// Returns the mapped charges in m_oDataSource order, which is insertion order rather than
        /// the sorted, grouped view order.
        /// </summary>
        private InstallationChargeList GetInstallationCharges()
        {
            InstallationChargeList installationCharges = new InstallationChargeList();

            foreach (ChargeBindingModel chargeBindingModel in m_oDataSource)
            {
                installationCharges.Add(m_oDataSourceMap[chargeBindingModel]);
            }

            return installationCharges;
        }

        private void ApplyStyle()
        {
            // Assigns styles from the style dictionary for this application object to the labels,
            // grid-bar buttons, column headers and list. It also adds one group style for category
            // group items, so each further call would add another group style.
            InstallationChargeStyleDictionary installStyleDict = InstallationChargeStyleDictionary.GetOrCreate(m_oAppObject);
            this.lblAdd.Style = installStyleDict["BaseLabel"];
            this.lblEdit.Style = installStyleDict["BaseLabel"];
            this.lblDelete.Style = installStyleDict["BaseLabel"];
            this.lblCopy.Style = installStyleDict["BaseLabel"];
            this.lblCategory.Style = installStyleDict["BaseLabel"];
            this.lblOverrides.Style = installStyleDict["BaseLabel"];
            this.lblRemoveOverrides.Style = installStyleDict["BaseLabel"];
            this.lblDeleteCharge.Style = installStyleDict["BaseLabel"];
            this.lblClient.Style = installStyleDict["BaseLabel"];

            this.bdExpandAll.Style = installStyleDict["BaseBorderButton"];
            this.bdCollapseAll.Style = installStyleDict["BaseBorderButton"];
            this.bdSelectAll.Style = installStyleDict["BaseBorderButton"];
            this.bdSelectNone.Style = installStyleDict["BaseBorderButton"];

            this.btnExpandAll.Style = installStyleDict["BaseButton"];
            this.btnCollapseAll.Style = installStyleDict["BaseButton"];
            this.btnSelectAll.Style = installStyleDict["BaseButton"];
            this.btnSelectNone.Style = installStyleDict["BaseButton"];

            this.colCategory.HeaderContainerStyle = installStyleDict["BaseGridViewColumnHeader"];
            this.colName.HeaderContainerStyle = installStyleDict["BaseGridViewColumnHeader"];
            this.colChargeType.HeaderContainerStyle = installStyleDict["BaseGridViewColumnHeader"];
            this.colDealerType.HeaderContainerStyle = installStyleDict["BaseGridViewColumnHeader"];
            this.colDealerPricePercent.HeaderContainerStyle = installStyleDict["BaseGridViewColumnHeader"];
            this.colCustomerType.HeaderContainerStyle = installStyleDict["BaseGridViewColumnHeader"];
            this.colCustomerPricePercent.HeaderContainerStyle = installStyleDict["BaseGridViewColumnHeader"];
            this.colQuantity.HeaderContainerStyle = installStyleDict["BaseGridViewColumnHeader"];
            this.colDealerQuantity.HeaderContainerStyle = installStyleDict["BaseGridViewColumnHeader"];
            this.lvInstallationCharges.Style = installStyleDict["BaseListView"];
            this.lvInstallationCharges.ItemContainerStyle = installStyleDict["BaseListViewItem"];

            GroupStyle groupStyle = new GroupStyle();
            groupStyle.ContainerStyle = installStyleDict["BaseGroupItem"];
            this.lvInstallationCharges.GroupStyle.Add(groupStyle);
        }

        /// <summary>
        /// A null builder is ignored. The first value is appended as it is; each later value,
        /// prefixed with a newline when isAddNewLine is true, goes through the AppendStringFormat
        /// resource format. Example: Material then Labor gives Material followed by the formatted
        /// newline and Labor.
        /// </summary>
        private void AppendString(StringBuilder sBuilder, string value, bool isAddNewLine)
        {
            if (sBuilder != null)
            {
                if (sBuilder.Length > 0)
                {
                    if (isAddNewLine)
                    {
                        value = Environment.NewLine + value;
                    }
                    sBuilder.AppendFormat(GeneralUIResources.Strings.AppendStringFormat, value);
                }
                else
                {
                    sBuilder.Append(value);
                }
            }
        }

        /// <summary>
        /// Adjusts columns and the client picker for the configured line-level charge method.
        /// LabelGroup hides the picker and Copy, and drops the dealer columns unless the user may
        /// edit dealer pricing. LabelClient always drops the dealer columns and shows the picker
        /// and Copy only in Normal context, where it also fills the combo. Other methods change
        /// nothing here, and removing a column that Initialize already removed has no effect.
        /// </summary>
        private void LoadClients()
        {
            GridViewColumnCollection columns = ((GridView)this.lvInstallationCharges.View).Columns;
            if (this.m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.LabelGroup)
            {
                this.spClient.Visibility = Visibility.Collapsed;
                this.btnCopy.Visibility = Visibility.Collapsed;

                if (!m_bUserCanEditDealerPrice)
                {
                    columns.Remove(this.colDealerType);
                    columns.Remove(this.colDealerPricePercent);
                    columns.Remove(this.colDealerQuantity);
                }
            }
            else if (this.m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.LabelClient)
            {
                columns.Remove(this.colDealerType);
                columns.Remove(this.colDealerPricePercent);
                columns.Remove(this.colDealerQuantity);

                if (this.m_eContolContext == InstallationChargeControlContext.Normal)
                {
                    this.spClient.Visibility = Visibility.Visible;
                    this.btnCopy.Visibility = Visibility.Visible;
                    this.InitializeClientDropDownLists();
                }
                else
                {
                    this.spClient.Visibility = Visibility.Collapsed;
                    this.btnCopy.Visibility = Visibility.Collapsed;
                }
            }
        }

        private void ExpandAll(bool isExpandAll)
        {
            foreach (Expander expander in ChargeBindingHelper.GetChildObjects<Expander>(this.lvInstallationCharges))
            {
                expander.IsExpanded = isExpandAll;
            }
        }

        /// <summary>
        /// For each distinct category ID among checked rows, clones the matching category, clears
        /// the clone's Charges and refills it with the mapped charges of the checked rows in that
        /// category. Categories not found in m_oInstallCategories are skipped, and the result is
        /// empty when nothing is checked. Example: checked rows in categories 3, 3 and 7 give
        /// category 3 with two charges and category 7 with one.
        /// </summary>
        private InstallationCategoryList GetCheckedInstallationCategoryList()
        {
            InstallationCategoryList categories = new InstallationCategoryList();
            List<ChargeBindingModel> chargeBindingModels = this.m_oDataSource.Where(c => c.IsChecked == true).ToList();

            if (chargeBindingModels.Count > 0)
            {
                foreach (int categoryID in chargeBindingModels.Select(c => c.CategoryID).Distinct().ToList())
                {
                    InstallationCategory category = m_oInstallCategories.Where(c => c.CategoryID == categoryID).FirstOrDefault();

                    if (category != null)
                    {
                        InstallationCategory _category = category.Clone();
                        _category.Charges.Clear();

                        foreach (ChargeBindingModel chargeBindingModel in chargeBindingModels)
                        {
                            if (chargeBindingModel.CategoryID == _category.CategoryID)
                            {
                                _category.Charges.Add(m_oDataSourceMap[chargeBindingModel]);
                            }
                        }

                        categories.Add(_category);
                    }
                }
            }

            return categories;
        }

        /// <summary>
        /// Collects every mapped charge by walking the dictionary keys, so the order is the
        /// dictionary's, unlike GetInstallationCharges, which follows the list.
        /// </summary>
        private InstallationChargeList GetCharges()
        {
            InstallationChargeList installCharges = new InstallationChargeList();

            foreach (ChargeBindingModel chargeBindingModel in m_oDataSourceMap.Keys)
            {
                installCharges.Add(m_oDataSourceMap[chargeBindingModel]);
            }

            return installCharges;
        }

        /// <summary>
        /// Maps the row to the new charge and copies display fields from a freshly built model onto
        /// the existing row, so the row instance, and therefore its dictionary key, stays the same.
        /// Quantities are not copied.
        /// </summary>
        private void UpdateCharge(ChargeBindingModel chargeBindingModel, InstallationCharge installCharge)
        {
            m_oDataSourceMap[chargeBindingModel] = installCharge;

            ChargeBindingModel chargeBindingModelGUI = GetChargeBindingModel(installCharge);

            chargeBindingModel.Category = chargeBindingModelGUI.Category;
            chargeBindingModel.ChargeName = chargeBindingModelGUI.ChargeName;
            chargeBindingModel.ChargeType = chargeBindingModelGUI.ChargeType;
            chargeBindingModel.CustomerPricePercent = chargeBindingModelGUI.CustomerPricePercent;
            chargeBindingModel.CustomerType = chargeBindingModelGUI.CustomerType;
            chargeBindingModel.DealerPricePercent = chargeBindingModelGUI.DealerPricePercent;
            chargeBindingModel.DealerType = chargeBindingModelGUI.DealerType;
        }

        /// <summary>
        /// Matches by ChargeID rather than by instance, and removes only the first matching row
        /// from both the list and the map.
        /// </summary>
        private void DeleteChargeFromGrid(InstallationCharge installCharge)
        {
            ChargeBindingModel chargeBindingModel = null;

            foreach (ChargeBindingModel chargeBindingModelItem in this.m_oDataSource)
            {
                if (chargeBindingModelItem.ChargeID == installCharge.ChargeID)
                {
                    chargeBindingModel = chargeBindingModelItem;
                    break;
                }
            }

            if (chargeBindingModel != null)
            {
                this.m_oDataSource.Remove(chargeBindingModel);
                this.m_oDataSourceMap.Remove(chargeBindingModel);
            }
        }

        private void SetControlContext(InstallationChargeControlContext controlContext)
        {
            this.m_eContolContext = controlContext;
            if (controlContext == InstallationChargeControlContext.Normal)
            {
                // Normal context shows charges in their stored unit system, so prices are not
                // converted.
                this.m_bUseImperialUnits = this.m_bChargeUsesImperialUnits;
                this.m_bUnitConversionRequired = false;
                this.btnAdd.Visibility = System.Windows.Visibility.Visible;
                this.btnEdit.Visibility = System.Windows.Visibility.Visible;
                this.btnDelete.Visibility = System.Windows.Visibility.Visible;
                this.Separator1.Visibility = System.Windows.Visibility.Visible;
                this.btnCopy.Visibility = System.Windows.Visibility.Visible;
                this.btnCategory.Visibility = System.Windows.Visibility.Visible;
                this.Separator2.Visibility = System.Windows.Visibility.Visible;
                this.btnOverrides.Visibility = System.Windows.Visibility.Collapsed;
                this.btnRemoveOverrides.Visibility = System.Windows.Visibility.Collapsed;
                this.btnDeleteCharge.Visibility = System.Windows.Visibility.Collapsed;
                // When Initialize calls this, categories are not loaded yet, so Add stays disabled
                // until the later call.
                this.UpdateToolStripButtons();
            }
            else if (controlContext == InstallationChargeControlContext.Quote)
            {
                // Quote context shows the user's preferred unit system, and conversion is needed
                // only when it differs from the charges' system. Example: an imperial user with
                // metric charges gives true and false, so conversion is required.
                this.m_bUseImperialUnits = this.m_oAppObject.User.ApplicationPreferences.UserType != ManufacturerMeasurementTypes.Metric;
                this.m_bUnitConversionRequired = this.m_bUseImperialUnits != this.m_bChargeUsesImperialUnits;
                this.btnAdd.Visibility = System.Windows.Visibility.Collapsed;
                this.btnEdit.Visibility = System.Windows.Visibility.Collapsed;
                this.btnDelete.Visibility = System.Windows.Visibility.Collapsed;
                this.Separator1.Visibility = System.Windows.Visibility.Collapsed;
                this.btnCopy.Visibility = System.Windows.Visibility.Collapsed;
                this.btnCategory.Visibility = System.Windows.Visibility.Collapsed;
                this.Separator2.Visibility = System.Windows.Visibility.Collapsed;
                if (this.m_bCanOverrideInstallPricing)
                {
                    this.btnOverrides.Visibility = System.Windows.Visibility.Visible;
                }
                else
                {
                    this.btnOverrides.Visibility = System.Windows.Visibility.Collapsed;
                }
            }
            else if (controlContext == InstallationChargeControlContext.Client)
            {
                // Client context sets units as in Normal context but leaves button visibility as
                // it is.
                this.m_bUseImperialUnits = this.m_bChargeUsesImperialUnits;
                this.m_bUnitConversionRequired = false;
            }
        }

        private void UpdateToolStripButtons()
        {
            // Selection counts drive the enabled state in Normal context and the override buttons
            // in Quote context.
            bool hasOneSelected = this.lvInstallationCharges.SelectedItems.Count == 1;
            bool hasAtLeastOneSelected = this.lvInstallationCharges.SelectedItems.Count >= 1;
            bool hasMultipleSelected = this.lvInstallationCharges.SelectedItems.Count > 1;

            if (this.m_eContolContext == InstallationChargeControlContext.Normal)
            {
                // Add needs edit permission, at least one category and no more than one selected
                // row; Delete accepts any non-empty selection. Copy also needs the LabelClient
                // method, rows to copy, more than one client and a selected client.
                this.btnAdd.IsEnabled = this.UserCanEditCharges && m_oInstallCategories != null && m_oInstallCategories.Count > 0 && !hasMultipleSelected;
                this.btnEdit.IsEnabled = this.UserCanEditCharges && hasOneSelected;
                this.btnCopy.IsEnabled = this.UserCanEditCharges && m_oDataSource.Count > 0 && m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.LabelClient && this.cboClients.Items != null && this.cboClients.Items.Count > 1 && this.cboClients.SelectedIndex >= 0 && !hasMultipleSelected;
                this.btnDelete.IsEnabled = this.UserCanEditCharges && hasAtLeastOneSelected;
                this.btnCategory.IsEnabled = this.UserCanEditCharges && !hasMultipleSelected;
            }
            else if (this.m_eContolContext == InstallationChargeControlContext.Quote)
            {
                // In Quote context nothing changes when no row is selected, so the buttons keep
                // their last state.
                ChargeBindingModel chargeBindingModel = this.lvInstallationCharges.SelectedItem as ChargeBindingModel;
                if (chargeBindingModel != null)
                {
                    InstallationCharge currentInstallCharge = m_oDataSourceMap[chargeBindingModel];

                    // Rows added through AddCharge cannot be overridden; instead they can be
                    // deleted when the user has override permission.
                    this.btnOverrides.IsEnabled = hasOneSelected && chargeBindingModel.OriginalCharge == null;
                    if ((hasOneSelected && chargeBindingModel.OriginalCharge != null) && this.m_bCanOverrideInstallPricing)
                    {
                        this.btnDeleteCharge.Visibility = System.Windows.Visibility.Visible;
                    }
                    else
                    {
                        this.btnDeleteCharge.Visibility = System.Windows.Visibility.Collapsed;
                    }

                    // Remove Overrides is shown only when the row's original charge is reported by
                    // ChargeBindingHelper.IsDifferent as different from the current charge.
                    if (hasOneSelected && chargeBindingModel.OriginalInstallationCharge != null && ChargeBindingHelper.IsDifferent(currentInstallCharge, chargeBindingModel.OriginalInstallationCharge) && this.m_bCanOverrideInstallPricing)
                    {
                        this.btnRemoveOverrides.Visibility = System.Windows.Visibility.Visible;
                    }
                    else
                    {
                        this.btnRemoveOverrides.Visibility = System.Windows.Visibility.Collapsed;
                    }
                }
            }
        }

        /// <summary>
        /// Builds the display values for one charge. With no categories loaded the model keeps its
        /// defaults, ChargeID included, so categories must be loaded first. A CategoryID missing
        /// from the list leaves Category unset while every other field is still filled.
        /// </summary>
        private ChargeBindingModel GetChargeBindingModel(InstallationCharge charge)
        {
            ChargeBindingModel chargeBindingModel = new ChargeBindingModel();

            if (this.m_oInstallCategories != null && this.m_oInstallCategories.Count > 0)
            {
                InstallationCategory category = this.m_oInstallCategories.Where(c => c.CategoryID == charge.CategoryID).FirstOrDefault();

                if (category != null)
                {
                    chargeBindingModel.Category = category.CategoryName;
                }

                chargeBindingModel.CategoryID = charge.CategoryID;
                chargeBindingModel.ChargeID = charge.ChargeID;
                chargeBindingModel.ChargeName = charge.ChargeName;
                chargeBindingModel.ChargeType = this.GetChargeType(charge);
                chargeBindingModel.CustomerPricePercent = this.GetCustomerPricePercent(charge);
                chargeBindingModel.CustomerType = this.GetCustomerType(charge);
                chargeBindingModel.DealerPricePercent = this.GetDealerPricePercent(charge);
                chargeBindingModel.DealerType = this.GetDealerType(charge);
                // Quantities are rounded to four places and always shown with four decimals: 2.5
                // becomes 2.5000 and 1.23456 becomes 1.2346.
                chargeBindingModel.CustomerQuantity = Math.Round(charge.CustomerChargeQuantity, 4).ToString("0.0000");
                chargeBindingModel.DealerQuantity = Math.Round(charge.DealerChargeQuantity, 4).ToString("0.0000");
            }

            return chargeBindingModel;
        }

        private string GetChargeType(InstallationCharge charge)
        {
            // Uses only the customer charge type; any value other than the three handled gives an
            // empty string.
            string chargeType = string.Empty;

            switch (charge.CustomerChargeType)
            {
                case InstallationChargeTypes.Labor:
                    chargeType = CommonLibraryResources.Strings.Labor;
                    break;
                case InstallationChargeTypes.Material:
                    chargeType = CommonLibraryResources.Strings.Material;
                    break;
                case InstallationChargeTypes.MaterialAndLabor:
                    // For MaterialAndLabor, material is listed above labor, on separate lines.
                    StringBuilder sb = new StringBuilder();
                    sb.Append(CommonLibraryResources.Strings.Material);
                    this.AppendString(sb, CommonLibraryResources.Strings.Labor, true);
                    chargeType = sb.ToString();
                    break;
            }

            return chargeType;
        }

        private string GetDealerType(InstallationCharge charge)
        {
            // The material type is cast to InstallationLaborTypes so the same labels serve both
            // parts. For MaterialAndLabor the labor label goes on a new line under the material
            // label, and other charge types give an empty string.
            StringBuilder sbDealerType = new StringBuilder();

            if (charge.DealerChargeType == InstallationChargeTypes.Material)
            {
                this.AppendString(sbDealerType, this.GetInstallationType((InstallationLaborTypes)charge.DealerMaterialType), true);
            }
            else if (charge.DealerChargeType == InstallationChargeTypes.Labor)
            {
                this.AppendString(sbDealerType, this.GetInstallationType(charge.DealerLaborType), true);
            }
            else if (charge.DealerChargeType == InstallationChargeTypes.MaterialAndLabor)
            {
                this.AppendString(sbDealerType, this.GetInstallationType((InstallationLaborTypes)charge.DealerMaterialType), true);
                this.AppendString(sbDealerType, this.GetInstallationType(charge.DealerLaborType), true);
            }

            return sbDealerType.ToString();
        }

        private string GetDealerPricePercent(InstallationCharge charge)
        {
            // Material is handled first, then labor, and in each a positive price wins over a
            // percent. Prices are unit-converted, rounded to two places and shown as currency in
            // the current culture; percents get the resource percent symbol. A part with neither
            // value positive adds nothing. Example: a material percent of 15 and a labor price of
            // 40 give 15 with the symbol, then 40 as currency on the next line.
            StringBuilder sbDealerPricePercent = new StringBuilder();

            if (charge.DealerMaterialPrice > 0)
            {
                this.AppendString(sbDealerPricePercent, Math.Round(this.GetConvertedPrice(charge.DealerMaterialPrice, charge.GetMaterialDimensionType(false), false), 2).ToString("C"), true);
            }
            else if (charge.DealerMaterialPercent > 0)
            {
                this.AppendString(sbDealerPricePercent, charge.DealerMaterialPercent.ToString() + GeneralUIResources.Strings.PercentageSymbol, true);
            }

            if (charge.DealerLaborPrice > 0)
            {
                this.AppendString(sbDealerPricePercent, Math.Round(this.GetConvertedPrice(charge.DealerLaborPrice, charge.GetLaborDimensionType(false), false), 2).ToString("C"), true);
            }
            else if (charge.DealerLaborPercent > 0)
            {
                this.AppendString(sbDealerPricePercent, charge.DealerLaborPercent.ToString() + GeneralUIResources.Strings.PercentageSymbol, true);
            }

            return sbDealerPricePercent.ToString();
        }

        private string GetCustomerType(InstallationCharge charge)
        {
            // Same as GetDealerType, but reads the customer fields.
            StringBuilder sbCustomerType = new StringBuilder();

            if (charge.CustomerChargeType == InstallationChargeTypes.Material)
            {
                this.AppendString(sbCustomerType, this.GetInstallationType((InstallationLaborTypes)charge.CustomerMaterialType), true);
            }
            else if (charge.CustomerChargeType == InstallationChargeTypes.Labor)
            {
                this.AppendString(sbCustomerType, this.GetInstallationType(charge.CustomerLaborType), true);
            }
            else if (charge.CustomerChargeType == InstallationChargeTypes.MaterialAndLabor)
            {
                this.AppendString(sbCustomerType, this.GetInstallationType((InstallationLaborTypes)charge.CustomerMaterialType), true);
                this.AppendString(sbCustomerType, this.GetInstallationType(charge.CustomerLaborType), true);
            }

            return sbCustomerType.ToString();
        }

        private string GetCustomerPricePercent(InstallationCharge charge)
        {
            // Same as GetDealerPricePercent, but reads the customer prices and percents.
            StringBuilder sbCustomerPricePercent = new StringBuilder();

            if (charge.CustomerMaterialPrice > 0)
            {
                this.AppendString(sbCustomerPricePercent, Math.Round(this.GetConvertedPrice(charge.CustomerMaterialPrice, charge.GetMaterialDimensionType(false), false), 2).ToString("C"), true);
            }
            else if (charge.CustomerMaterialPercent > 0)
            {
                this.AppendString(sbCustomerPricePercent, charge.CustomerMaterialPercent.ToString() + GeneralUIResources.Strings.PercentageSymbol, true);
            }

            if (charge.CustomerLaborPrice > 0)
            {
                this.AppendString(sbCustomerPricePercent, Math.Round(this.GetConvertedPrice(charge.CustomerLaborPrice, charge.GetLaborDimensionType(false), false), 2).ToString("C"), true);
            }
            else if (charge.CustomerLaborPercent > 0)
            {
                this.AppendString(sbCustomerPricePercent, charge.CustomerLaborPercent.ToString() + GeneralUIResources.Strings.PercentageSymbol, true);
            }

            return sbCustomerPricePercent.ToString();
        }

        /// <summary>
        /// Every call in this control passes fromRow false, which leaves both flags unchanged; true
        /// would invert both. Nothing changes unless m_bUnitConversionRequired is set. When display
        /// is imperial and charges are not, Length is multiplied by .3048 and Area by .0929; in the
        /// opposite case by 3.2808 and 10.7639. Example: a Length price of 10 becomes 3.048, shown
        /// as 3.05. Other dimension types keep conversion at zero, so the price is unchanged.
        /// </summary>
        private decimal GetConvertedPrice(decimal basePrice, InstallationDimensionType dimType, bool fromRow)
        {
            decimal convertedPrice = basePrice;

            bool doConvertFrom = m_bUseImperialUnits ^ fromRow;
            bool doConvertTo = m_bChargeUsesImperialUnits ^ fromRow;
            decimal conversion = decimal.Zero;

            if (this.m_bUnitConversionRequired)
            {
                if (doConvertFrom && !doConvertTo)
                {
                    switch (dimType)
                    {
                        case InstallationDimensionType.Length:
                            conversion = (decimal).3048;
                            break;
                        case InstallationDimensionType.Area:
                            conversion = (decimal).0929;
                            break;
                    }
                }
                else if (!doConvertFrom && doConvertTo)
                {
                    switch (dimType)
                    {
                        case InstallationDimensionType.Length:
                            conversion = (decimal)3.2808;
                            break;
                        case InstallationDimensionType.Area:
                            conversion = (decimal)10.7639;
                            break;
                    }
                }

                if (conversion > 0)
                {
                    convertedPrice = basePrice * conversion;
                }
            }

            return convertedPrice;
        }

        /// <summary>
        /// The length and area labels follow m_bUseImperialUnits; an unmatched type gives an empty
        /// string.
        /// </summary>
        private string GetInstallationType(InstallationLaborTypes type)
        {
            string installType = string.Empty;

            switch (type)
            {
                case InstallationLaborTypes.FixedPrice:
                    installType = CommonLibraryResources.Strings.InstallTypeFixedPrice;
                    break;
                case InstallationLaborTypes.PercentOfLinePrice:
                    installType = CommonLibraryResources.Strings.InstallTypePercent;
                    break;
                case InstallationLaborTypes.UOMLengthPrice:
                    installType = m_bUseImperialUnits ? CommonLibraryResources.Strings.InstallTypeLengthPriceImp : CommonLibraryResources.Strings.InstallTypeLengthPriceMetric;
                    break;
                case InstallationLaborTypes.UOMSquarePrice:
                    installType = m_bUseImperialUnits ? CommonLibraryResources.Strings.InstallTypeAreaPriceImp : CommonLibraryResources.Strings.InstallTypeAreaPriceMetric;
                    break;
                case InstallationLaborTypes.UOMLengthPriceRange:
                    installType = m_bUseImperialUnits ? CommonLibraryResources.Strings.InstallTypeLengthPriceRangeImp : CommonLibraryResources.Strings.InstallTypeLengthPriceRangeMetric;
                    break;
                case InstallationLaborTypes.UOMSquarePriceRange:
                    installType = m_bUseImperialUnits ? CommonLibraryResources.Strings.InstallTypeAreaPriceRangeImp : CommonLibraryResources.Strings.InstallTypeAreaPriceRangeMetric;
                    break;
                case InstallationLaborTypes.UOMLengthPercentRange:
                    installType = m_bUseImperialUnits ? CommonLibraryResources.Strings.InstallTypeLengthPctRangeImp : CommonLibraryResources.Strings.InstallTypeLengthPctRangeMetric;
                    break;
                case InstallationLaborTypes.UOMSquarePercentRange:
                    installType = m_bUseImperialUnits ? CommonLibraryResources.Strings.InstallTypeAreaPctRangeImp : CommonLibraryResources.Strings.InstallTypeAreaPctRangeMetric;
                    break;
            }

            return installType;
        }

        /// <summary>
        /// Fills the combo from the helper and selects the entry whose ID equals ClientID.
        /// Selecting an item raises cboClients_SelectionChanged, which locks and loads that client.
        /// With exactly one client, that client is selected and the combo is disabled.
        /// </summary>
        private void InitializeClientDropDownLists()
        {
            this.cboClients.Items.Clear();
            this.m_oClients = InstallationChargeHelper.GetClients(this.m_oAppObject);

            foreach (NameGUID item in this.m_oClients)
            {
                this.cboClients.Items.Add(item);
                if (item.ID == this.ClientID)
                {
                    this.cboClients.SelectedItem = item;
                }
            }

            if (this.cboClients.Items.Count == 1)
            {
                this.cboClients.SelectedItem = this.cboClients.Items[0];
                this.cboClients.IsEnabled = false;
            }
        }

        private void FireInstallationChargeCheckChanged()
        {
            // Raised only when a handler is attached.
            if (this.ChargeCheckChangedEvent != null)
            {
                this.ChargeCheckChangedEvent();
            }
        }

        /// <summary>
        /// Fetches every charge for the client from the helper and rebuilds both collections from
        /// scratch, so row models held elsewhere, such as the old selection, no longer belong to
        /// the map.
        /// </summary>
        private void LoadInstallCharges(Guid? clientID)
        {
            InstallationChargeList sourceInstallCharges = InstallationChargeHelper.GetInstallationChargesAll(this.m_oAppObject, clientID, null);

            this.m_oDataSourceMap.Clear();
            this.m_oDataSource.Clear();

            foreach (InstallationCharge charge in sourceInstallCharges)
            {
                ChargeBindingModel chargeBindingModel = this.GetChargeBindingModel(charge);

                this.m_oDataSourceMap.Add(chargeBindingModel, charge);
                this.m_oDataSource.Add(chargeBindingModel);
            }
        }

        /// <summary>
        /// Replaces the category list; loadFromLocal is passed through to the helper and is true
        /// only in Quote context.
        /// </summary>
        private void LoadInstallCategories(Guid? clientID, bool loadFromLocal = false)
        {
            this.m_oInstallCategories = InstallationChargeHelper.GetInstallationCategories(this.m_oAppObject, clientID, null, loadFromLocal);
        }

        private void SelectedAllItems(bool isSelectedAll)
        {
            foreach (CheckBox chk in ChargeBindingHelper.GetChildObjects<CheckBox>(this.lvInstallationCharges))
            {
                chk.IsChecked = isSelectedAll;
            }
        }

        private void LoadControlText()
        {
            // The labels use the configured client singular and plural names in title case.
            lblClient.Content = m_oAppObject.AppConfig.SystemNameClientSingular.ToTitleCase() + ":";
            lblCopy.Content = string.Format(GeneralUIResources.Strings.CopyChargesToOtherClients, m_oAppObject.AppConfig.SystemNameClientPlural.ToTitleCase());
        }

        /// <summary>
        /// For each row border tagged with a row model, when the row's original charge differs from
        /// its mapped charge, the border's current background is stored on the model and replaced
        /// by light sky blue. Otherwise a stored background is put back and then cleared.
        /// </summary>
        private void UpdateBackgroundForOverride()
        {
            foreach (Border border in ChargeBindingHelper.GetChildObjects<Border>(this.lvInstallationCharges))
            {
                if (border.Tag != null && border.Tag is ChargeBindingModel)
                {
                    ChargeBindingModel chargeBindingModel = border.Tag as ChargeBindingModel;
                    InstallationCharge currentInstallCharge = m_oDataSourceMap[chargeBindingModel];

                    if (chargeBindingModel.OriginalInstallationCharge != null && ChargeBindingHelper.IsDifferent(currentInstallCharge, chargeBindingModel.OriginalInstallationCharge))
                    {
                        chargeBindingModel.Background = border.Background;
                        border.Background = System.Windows.Media.Brushes.LightSkyBlue;
                    }
                    else if (chargeBindingModel.Background != null)
                    {
                        border.Background = chargeBindingModel.Background;
                        chargeBindingModel.Background = null;
                    }
                }

            }
        }

        /// <summary>
        /// Gives the category and name columns whatever viewport width the other fixed-width
        /// columns leave, split evenly when both are present. Example: a viewport of 800 with 500
        /// used by other columns gives 150 each. If the others used 820, the remainder of -20 is
        /// raised to the minimum of 60, giving 30 each. With only one of the two columns the
        /// minimum is 30.
        /// </summary>
        private void ResizeInstallCharge()
        {
            double gridViewportWidth = this.GridViewportWidth;

            // Skips sizing before layout, while the width is still NaN or 0.
            if (Double.IsNaN(gridViewportWidth) || gridViewportWidth <= 0)
            {
                return;
            }

            GridViewColumnCollection columns = ((GridView)this.lvInstallationCharges.View).Columns;
            bool hasCategoryColumn = false;
            bool hasNameColumn = false;
            
            foreach (GridViewColumn column in columns)
            {
                FixedWidthGridViewColumn colWithFixedWidth = column as FixedWidthGridViewColumn;

                if (column == this.colCategory)
                {
                    hasCategoryColumn = true;
                }
                else if (column == this.colName)
                {
                    hasNameColumn = true;
                }
                else
                {
                    // Every column other than category and name is read as a
                    // FixedWidthGridViewColumn, and its fixed width is subtracted from the space
                    // left.
                    gridViewportWidth = gridViewportWidth - colWithFixedWidth.FixedWidth;
                }
            }

            double minWidth = hasCategoryColumn && hasNameColumn ? 60 : 30;
            gridViewportWidth = Math.Max(gridViewportWidth, minWidth);

            if (hasCategoryColumn && hasNameColumn)
            {
                this.colCategory.FixedWidth = gridViewportWidth / 2;
                this.colName.FixedWidth = gridViewportWidth / 2;
            }
            else if (hasCategoryColumn)
            {
                this.colCategory.FixedWidth = gridViewportWidth;
            }
            else if (hasNameColumn)
            {
                this.colName.FixedWidth = gridViewportWidth;
            }
        }
        #endregion
    }
}
