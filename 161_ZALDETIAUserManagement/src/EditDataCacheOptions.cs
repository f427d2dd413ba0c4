/*
 * Shows, edits and saves one user's data cache options, and when allowed, copies them to several
 * users picked in a grid. The constructor sets the layout from its flags, and the Load handler
 * creates the data access object and fills the controls, either from a CacheOptions value set
 * before the form is shown or from the server. Submit copies the controls into the shared options
 * object, then, if saving on exit, runs the server updates on a thread-pool worker while a modal
 * progress box blocks the UI thread. The worker reports failures through m_sErrorMessage, which
 * SaveData reads after the box's ShowDialog returns.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.UI;
using WeltaRia.WebCommon;
using UserManagementResources;

namespace ZALDETIA.UserManagement
{
    public partial class EditDataCacheOptions : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/User_Management/Data_Cache_Options_Form.htm";

        private bool m_bSaveUponExit;
        private bool m_bCanUpdateOtherUsers;
        private bool m_bLoadCacheFromServer;
        /// <summary>
        /// True only when other users may be updated, saving on exit is on and the supplied user
        /// list has at least one entry; it decides whether the user grid is shown, filled and used
        /// as the list of targets.
        /// </summary>
        private bool m_bEditMultiple;
        private bool m_bCurrentUserUpdated;

        /// <summary>
        /// Grid index of colChecked, set in InitializeUsers; until then it keeps the default 0.
        /// </summary>
        private int m_iCheckBoxColumn;

        /// <summary>
        /// Written by the worker thread and read on the UI thread after the progress box closes;
        /// each per-user failure starts with a newline.
        /// </summary>
        private string m_sErrorMessage;

        private clsApplicationObject m_oAppObject;
        private List<UserDataMgt> m_lUsers;
        private UserDataMgt m_oCurrentUser;
        /// <summary>
        /// Rows that were selected when the mouse went down on a checkbox cell, captured before the
        /// click changes the selection.
        /// </summary>
        private List<int> m_lPreviousSelectedRows;

        private IUserManagementDataAccess m_wsConnect;
        private DataCacheOptions m_oCacheOptions;
        /// <summary>
        /// Indexes of checked grid rows, filled by SaveData just before the worker runs and cleared
        /// by the worker at its end.
        /// </summary>
        private List<int> m_lCheckedRows;

        public EditDataCacheOptions( clsApplicationObject AppObject, UserDataMgt CurrentUser, bool bSaveUponExit,
            bool CanUpdateOtherUsers, List<UserDataMgt> Users )
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;

            hpHelpProvider.HelpNamespace = EditDataCacheOptions.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword( this, EditDataCacheOptions.HELP_FILE_TOPIC );
            hpHelpProvider.SetHelpNavigator( this, HelpNavigator.Topic );
            hpHelpProvider.SetShowHelp( this, true );

            m_oAppObject = AppObject;
            m_oCurrentUser = CurrentUser;
            m_bSaveUponExit = bSaveUponExit;
            m_bCanUpdateOtherUsers = CanUpdateOtherUsers;
            m_lUsers = Users;

            m_bLoadCacheFromServer = true;
            m_lPreviousSelectedRows = new List<int>();
            m_lCheckedRows = new List<int>();
            m_sErrorMessage = string.Empty;
            m_bCurrentUserUpdated = false;            

            // With no users, or without save-on-exit, the form edits only the current user.
            m_bEditMultiple = m_bCanUpdateOtherUsers && m_bSaveUponExit
                && m_lUsers != null && m_lUsers.Count > 0;

            // The users panel is hidden, and both the height and the minimum height shrink by its
            // height, so the options and buttons fill the form.
            if( !m_bEditMultiple )
            {
                pnlUsers.Visible = false;
                this.MinimumSize = new Size( this.MinimumSize.Width,
                    ( this.Height - pnlUsers.Height ) );
                this.Height -= pnlUsers.Height;
            }

            // In save mode the bottom button panel is moved up to sit directly under the options
            // panel.
            if( m_bSaveUponExit )
            {
                btnSubmit.Text = "Submit";
                this.ttpOptions.SetToolTip( this.btnSubmit, "Saves the data cache options to the server." );
                pnlBottom.Top = pnlOptions.Bottom;
            }

            // The icon is taken from the loaded icon first, then from the icon file path if that
            // file exists; otherwise no icon is shown.
            if( m_oAppObject.AppConfig.ApplicationIconActual != null )
            {
                this.Icon = AppObject.AppConfig.ApplicationIconActual;
            }
            else if( File.Exists( m_oAppObject.AppConfig.ApplicationIcon ) )
            {
                this.Icon = new System.Drawing.Icon( m_oAppObject.AppConfig.ApplicationIcon );
            }
            else
            {
                this.ShowIcon = false;
            }

            dgvUsers.AlternatingRowsDefaultCellStyle.BackColor = AppObject.AppConfig.AlternateRowColor;
        }

        /// <summary>
        /// A null value is ignored. A non-null value must be set before the form loads, because it
        /// stops InitializeCache from fetching options from the server.
        /// </summary>
        public DataCacheOptions CacheOptions
        {
            get { return m_oCacheOptions; }
            set 
            {
                if( value != null )
                {
                    m_oCacheOptions = value;
                    m_bLoadCacheFromServer = false;                    
                }
            }
        }

        public bool CurrentUserUpdated
        {
            get { return m_bCurrentUserUpdated; }
        }

        private void InitializeCache()
        {
            if( m_bLoadCacheFromServer )
            {
                // m_wsConnect is created in the Load handler just before this call, so
                // InitializeCache must not run earlier.
                m_oCacheOptions = m_wsConnect.GetUserCacheOptions(
                    m_oCurrentUser.UserID, Guid.Empty );
            }            

            chkAutoloaderCache.Checked = m_oCacheOptions.AutoloaderCacheEnabled;            
            chkQuoteCache.Checked = m_oCacheOptions.QuoteCacheEnabled;
            txtCachePath.Text = m_oCacheOptions.CacheDirectory;
        }

        private void InitializeUsers()
        {
            foreach( UserDataMgt oUser in m_lUsers )
            {
                // Values follow the grid's column order: checkbox, user name, full name, company,
                // user ID. When FullName is null or empty, FullName, a space and LastName are
                // joined instead.
                object[] row = new object[] { false,
                    oUser.UserName,
                    ( oUser.FullName != null && oUser.FullName.Length > 0 ) ?
                    oUser.FullName : oUser.FullName + " " + oUser.LastName,
                    oUser.CompanyName,
                    oUser.UserID };

                dgvUsers.Rows.Add( row );
            }

            m_iCheckBoxColumn = this.dgvUsers.Columns.IndexOf( this.colChecked );
        }

        /// <summary>
        /// Without save-on-exit, nothing reaches the server; the edited options stay in
        /// CacheOptions for the caller, and btnSubmit's DialogResult.OK closes the form.
        /// </summary>
        private void SaveData()
        {
            m_oCacheOptions.AutoloaderCacheEnabled = chkAutoloaderCache.Checked;
            m_oCacheOptions.QuoteCacheEnabled = chkQuoteCache.Checked;
            m_oCacheOptions.CacheDirectory = txtCachePath.Text;

            FileSystemHelper.SetCacheDirectoryUNC( m_oCacheOptions, txtCachePath.Text );

            if( m_bSaveUponExit )
            {
                m_lCheckedRows.Clear();
                if( m_bCanUpdateOtherUsers )
                {
                    foreach( DataGridViewRow row in dgvUsers.Rows )
                    {
                        // A row counts as checked only when its cell value equals
                        // colChecked.TrueValue (true); unchecked rows hold false from
                        // InitializeUsers.
                        if( (row.Cells[m_iCheckBoxColumn].Value).Equals( colChecked.TrueValue ) )
                        {
                            m_lCheckedRows.Add( row.Index );
                        }
                    }
                }

                SaveUserData();

                // m_sErrorMessage is complete at this point, because SaveUserData returns only
                // after its modal progress box closes.
                if( m_sErrorMessage.Length > 0 )
                {
                    MessageBox.Show( Strings.TheFollowingErrorsOccuredWhileSavingData + Environment.NewLine +
                        m_sErrorMessage, this.Text,
                        MessageBoxButtons.OK, MessageBoxIcon.Error );

                    // btnSubmit carries DialogResult.OK, so resetting the result to None keeps the
                    // form open after an error and lets the user try again.
                    this.DialogResult = DialogResult.None;
                }
                else
                {
                    MessageBox.Show( Strings.DataSavedSuccessfully, this.Text,
                        MessageBoxButtons.OK, MessageBoxIcon.None );
                }
            }
        }

        /// <summary>
        /// Queues the worker with the progress box as its state, then blocks in ShowDialog. The
        /// worker's last step calls TerminateByDelegateOnly on that same box.
        /// </summary>
        private void SaveUserData()
        {
            ZALDETIAThreadBox4 oWorkingBox = new ZALDETIAThreadBox4( "Updating users with caching options...",
                "Updating" );

            //Queues the user work item to the thread pool.
            ThreadPool.QueueUserWorkItem( new WaitCallback( SaveUserDataThreaded ), oWorkingBox );

            oWorkingBox.ShowDialog();
            oWorkingBox.Dispose();
            oWorkingBox = null;
        }

        /// <summary>
        /// Runs on a thread-pool thread. Every path resets the error text, clears m_lCheckedRows
        /// and ends with TerminateByDelegateOnly, so the caller's ShowDialog has a single end
        /// point.
        /// </summary>
        private void SaveUserDataThreaded( object o )
        {
            ZALDETIAThreadBox4 oWorkingBox = (ZALDETIAThreadBox4)o;

            //Give our form a moment to load
            if( !oWorkingBox.UICreated )
            {
                // Waits a single time for 100 ms; it does not loop until UICreated turns true.
                Thread.Sleep( 100 );                
            }

            ZALDETIAProgressCallback4Invoker.InitializeByDelegateOnly( oWorkingBox );
            
            this.m_sErrorMessage = string.Empty;
            // The lock is taken on the current user. If it fails, no update is tried and only the
            // lock message is recorded, with no leading newline.
            bool bRetVal = m_wsConnect.GetAccessLock( m_oCurrentUser );

            if( bRetVal )
            {
                try
                {
                // The progress maximum is the number of updates. For example, three checked rows
                // give a maximum of 3 and values 1, 2 and 3. With no checked rows in multi mode,
                // the maximum is 0, nothing is sent, and the success message still appears.
                int iIterations = 1;

                if( m_bEditMultiple )
                {
                    iIterations = m_lCheckedRows.Count;
                }

                ZALDETIAProgressCallback4Invoker.SetMin( oWorkingBox, 0 );

                ZALDETIAProgressCallback4Invoker.SetMax( oWorkingBox, iIterations );

                ZALDETIAProgressCallback4Invoker.SetCurrentValue( oWorkingBox, 0 );

                if( !m_bEditMultiple )
                {
                    ZALDETIAProgressCallback4Invoker.SetLabelValue( oWorkingBox,
                        Strings.Updating + " " + m_oCurrentUser.UserName + " ..." );

                    ReturnCodes iRetVal = m_wsConnect.
                        UpdateUserCacheOptions( m_oCurrentUser.UserID, Guid.Empty,
                        m_oCacheOptions );

                    if( iRetVal != ReturnCodes.Success )
                    {
                        m_sErrorMessage += Environment.NewLine;
                        m_sErrorMessage += "The cache options for user " +
                            m_oCurrentUser.UserName + " could not be updated.";
                    }

                    ZALDETIAProgressCallback4Invoker.SetCurrentValue( oWorkingBox, 1 );
                }
                else
                {
                    int i = 0;

                    foreach( int iRow in m_lCheckedRows )
                    {
                        // The user name and ID are read back from the grid cells; the ID cell's
                        // text is parsed into a Guid.
                        string sUser = dgvUsers.Rows[iRow].Cells[this.colUserName.Name].Value.ToString();
                        Guid UserID = new Guid( dgvUsers.Rows[iRow].Cells[this.colUserID.Name].Value.ToString() );

                        ZALDETIAProgressCallback4Invoker.SetLabelValue( oWorkingBox,
                            Strings.Updating + " " + sUser + " ..." );

                        // The current user is recognised by user name, so the caller can read
                        // CurrentUserUpdated afterwards. The flag is set only in multi mode.
                        if( !m_bCurrentUserUpdated && sUser == m_oCurrentUser.UserName )
                        {
                            m_bCurrentUserUpdated = true;
                        }

                        ReturnCodes iRetVal = m_wsConnect.
                            UpdateUserCacheOptions( UserID, Guid.Empty, m_oCacheOptions );

                        if( iRetVal != ReturnCodes.Success )
                        {
                            m_sErrorMessage += Environment.NewLine;
                            m_sErrorMessage += "The cache options for user " + sUser + " could not be updated.";
                        }

                        i = i + 1;

                        ZALDETIAProgressCallback4Invoker.SetCurrentValue( oWorkingBox, i );
                    }
                }

                }
                catch( Exception ex )
                {
                    m_sErrorMessage += Environment.NewLine;
                    m_sErrorMessage += ex.Message;
                }
                finally
                {
                    // Releases the lock after success, after failed updates and after exceptions;
                    // any exception is added to the error text instead of ending the thread.
                    m_wsConnect.ReleaseAccessLock( m_oCurrentUser );
                }
            }
            else
            {
                m_sErrorMessage += "A user lock could not be obtained.  Please try again later.";
            }

            // Cleared here as well as at the start of collection in SaveData, so a later submit
            // rebuilds the list from the grid.
            m_lCheckedRows.Clear();

            //Terminates the thread safely.
            ZALDETIAProgressCallback4Invoker.TerminateByDelegateOnly( oWorkingBox );
        }

        #region Event Handlers

        /// <summary>
        /// The data access object must exist before InitializeCache, which may query it. The grid
        /// is filled only in multi-user mode.
        /// </summary>
        private void EditDataCacheOptions_Load( object sender, EventArgs e )
        {
            m_wsConnect = ClassLibrary.CreateDataAccess( m_oAppObject.AppConfig,
                m_oAppObject.User );

            InitializeCache();

            if( m_bEditMultiple )
            {
                InitializeUsers();
            }
        }

        /// <summary>
        /// A non-empty path is used as the dialog's start folder; cancelling the dialog leaves the
        /// text unchanged.
        /// </summary>
        private void btnBrowse_Click( object sender, EventArgs e )
        {
            if( txtCachePath.Text.Length > 0 )
            {
                folderBrowserDialogCache.SelectedPath = txtCachePath.Text;
            }

            if( folderBrowserDialogCache.ShowDialog() == DialogResult.OK )
            {
                txtCachePath.Text = folderBrowserDialogCache.SelectedPath;
            }
        }

        /// <summary>
        /// The grid and its columns are read-only, so the checkbox never toggles by itself; this
        /// handler writes the values. The clicked cell's new value is applied to a group of rows
        /// rather than each row being toggled.
        /// </summary>
        private void dgvUsers_CellContentClick( object sender, DataGridViewCellEventArgs e )
        {
            if( e.ColumnIndex == m_iCheckBoxColumn )
            {
                DataGridViewCell cell = dgvUsers[e.ColumnIndex, e.RowIndex];

                bool IsChecked = false;

                if( bool.TryParse( cell.Value.ToString(), out IsChecked ) )
                {
                    IsChecked = !IsChecked;

                    // Example: rows 2, 3 and 4 are selected and row 3's unchecked box is clicked.
                    // The click collapses the selection to row 3, and row 3 is in the saved list,
                    // so the else branch sets rows 2, 3 and 4 to true and selects them again.
                    // Clicking outside the earlier selection, or while several rows stay selected,
                    // affects only the rows selected now.
                    if( dgvUsers.SelectedRows.Count > 1 || 
                        !m_lPreviousSelectedRows.Contains( e.RowIndex ) )
                    {
                        foreach( DataGridViewRow row in dgvUsers.SelectedRows )
                        {
                            row.Cells[e.ColumnIndex].Value = IsChecked;
                        }
                    }
                    else
                    {
                        foreach( int iRow in m_lPreviousSelectedRows )
                        {
                            dgvUsers[e.ColumnIndex, iRow].Value = IsChecked;
                            dgvUsers[e.ColumnIndex, iRow].Selected = true;
                        }
                    }
                }                
            }
        }

        private void dgvUsers_CellMouseDown( object sender, DataGridViewCellMouseEventArgs e )
        {
            //Store the previously selected rows because when we click on a checkbox
            //the row becomes selected, and this messes with our functionlaity
            if( e.ColumnIndex == m_iCheckBoxColumn )
            {
                m_lPreviousSelectedRows.Clear();
                foreach( DataGridViewRow row in dgvUsers.SelectedRows )
                {
                    m_lPreviousSelectedRows.Add( row.Index );
                }
            }
        }

        /// <summary>
        /// SaveData may set DialogResult to None so the form stays open when saving fails.
        /// </summary>
        private void btnSubmit_Click( object sender, EventArgs e )
        {
            SaveData();
        }

        #endregion
    }
}
