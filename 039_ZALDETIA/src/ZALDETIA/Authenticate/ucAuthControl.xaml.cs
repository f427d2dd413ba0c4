/*
 * A WPF login panel implementing IAuthControl. Its public setters and methods queue their visual
 * changes onto the control's Dispatcher. Button and link clicks raise the Login, Cancel,
 * ForgotPassword and NeedAUsername events for the host to handle. The username and password are
 * copied from the input boxes into the backing fields when OK is clicked, so after Login is
 * raised, UserName and Password hold the entered values. A one-time Loaded handler loads
 * autocomplete names and applies ShowForgotPasswordLink, so that property must be set before the
 * control loads.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using AuthControlResources;
using ZALDETIA.CommonLibrary;


namespace ZALDETIA.Authenticate
{
	/// <summary>
	/// Interaction logic for ucAuthControl.xaml
	/// </summary>
	public partial class ucAuthControl : UserControl, IAuthControl
	{
		private string userName;
		private string password;

		private bool _enableCancel;
		private bool _localChecked;
		private bool _remoteChecked;

		private ButtonAction _buttonOK;
		private ButtonAction _buttonCancel;

		private byte[] _Salt;
		private byte[] _HashedPassword;

		/// <summary>
		/// Stays null until the Loaded handler fills it; while null, txtUserName_Populating offers
		/// no suggestions.
		/// </summary>
		private IEnumerable<string> AutoCompleteUserNames;


		public ucAuthControl()
		{
			InitializeComponent();

			// Default value that the Loaded handler reads; a host must change it before loading
			// for the change to show.
			ShowForgotPasswordLink = true;
			EnableCancel = true;


			// Wrap the WPF buttons so they can be exposed as Windows Forms IButtonControl objects
			// through AcceptAction and CancelAction.
			_buttonOK = new ButtonAction(btnOk, ButtonActionTypes.Ok);
			_buttonCancel = new ButtonAction(btnCancel, ButtonActionTypes.Cancel);
			// The remote checkbox starts hidden; only ShowUseRemotingServer(true) makes it
			// visible.
			chkBoxRemote.Visibility = Visibility.Hidden;
			Loaded += UcAuthControl_Loaded;
			lblUserName.Content     = Strings.lblUserName;
			lblPassword.Content     = Strings.lblPassword;
			txtBoxRemote.Text       = Strings.txtBoxRemote;
			txtBoxLocal.Text        = Strings.txtBoxLocal;
			hyperForgotPassword.Inlines.Clear();
			hyperForgotPassword.Inlines.Add(Strings.hyperForgotPassword);
			hyperNeedUsername.Inlines.Clear();
			hyperNeedUsername.Inlines.Add(Strings.hyperNeedUsername);
			btnOk.Content           = Strings.btnOk;
			btnCancel.Content       = Strings.btnCancel;
		}


		public System.Windows.Forms.IButtonControl AcceptAction => _buttonOK;

		public System.Windows.Forms.IButtonControl CancelAction => _buttonCancel;

		public bool EnableCancel
		{
			get { return _enableCancel; }
			set
			{
				_enableCancel = value;

				// The change is queued rather than applied now. The lambda reads _enableCancel
				// when it runs, so if several sets are queued the last assigned value wins. Hidden
				// keeps the button's layout space.
				Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() =>
				{
					if (!_enableCancel)
					{
						btnCancel.Visibility = Visibility.Hidden;
					}
					else
					{
						btnCancel.Visibility = Visibility.Visible;
					}
				}));
			}

		}

		public bool LocalMode
		{
			get { return _localChecked; }
			set
			{
				// Only the checkbox is changed here. _localChecked is written only by
				// HandleLocalCheckBox, so reading LocalMode right after setting it can still
				// return the old value.
				Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() =>
				{
					chkBoxLocal.IsChecked = value;
				}));
			}
		}

		public string Password
		{
			get { return password; }
			set
			{
				// The field updates at once, so the getter sees the new value immediately; the
				// password box is filled later on the UI thread.
				password = value;

				Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() =>
				{
					txtPassword.Password = password;
				}));
			}
		}

		public bool ShowForgotPasswordLink { get; set; }

		public bool UseRemotingServer
		{
			get { return _remoteChecked; }
			set
			{
				// As with LocalMode, _remoteChecked is left to HandleRemoteCheckBox.
				Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() =>
				{
					chkBoxRemote.IsChecked = value;
				}));
			}
		}


		public string UserName
		{
			get { return userName; }
			set
			{
				userName = value;

				Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() =>
				{
					txtUserName.Text = userName;
				}));
			}
		}


		/// <summary>
		/// Salt for Password hash;
		/// </summary>
		public byte[] Salt
		{
			get { return _Salt; }
			set
			{
				_Salt = value;
			}
		}

		public byte[] HashedPassword
		{
			get { return _HashedPassword; }
			set
			{
				_HashedPassword = value;
			}
		}

		/// <summary>
		/// occurs when the Cancel Button is clicked
		/// </summary>
		public event EventHandler Cancel;

		/// <summary>
		/// occurs when the "Forgot Password" link is clicked
		/// </summary>
		public event EventHandler ForgotPassword;

		/// <summary>
		/// Occurs when the Login button is clicked
		/// </summary>
		public event EventHandler Login;

		/// <summary>
		/// occurs when the "Need A Username" link is clicked
		/// </summary>
		public event EventHandler NeedAUsername;


		/// <summary>
		/// Disables local mode on the control.
		/// </summary>
		public void DisableLocalMode()
		{
			Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() =>
			{
				chkBoxLocal.Visibility = Visibility.Hidden;
			}));
		}

		/// <summary>
		/// hides the FENMERO logo
		/// </summary>
		public void HideFENMEROLogo()
		{
			Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() =>
			{
				imgLogo.Visibility = Visibility.Hidden;
			}));
		}


		public void ShowUseRemotingServer(bool status)
		{
			Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() =>
			{
				if (status)
				{
					chkBoxRemote.Visibility = Visibility.Visible;
				}
				else
				{
					chkBoxRemote.Visibility = Visibility.Hidden;
				}
			}));
		}

		/// <summary>
		/// Nothing is released; the method exists to satisfy IAuthControl's IDisposable.
		/// </summary>
		public void Dispose()
		{

		}

		#region ui handlers

		private void UcAuthControl_Loaded(Object sender, RoutedEventArgs e)
		{
			// Unsubscribe first so this setup runs only once, even if WPF raises Loaded again when
			// the control is re-added to the tree.
			Loaded -= UcAuthControl_Loaded;
			AutoCompleteUserNames = AutoCompleteHelper.LoadDataAsStrings("UserEntries.xml");


			// This is the only read of ShowForgotPasswordLink, so setting it after the first load
			// has no visible effect.
			if (ShowForgotPasswordLink)
			{
				txtForgotPassword.Visibility = Visibility.Visible;
			}
			else
			{
				txtForgotPassword.Visibility = Visibility.Hidden;
				hyperForgotPassword.Focusable = false;
			}
			// The need-a-username link is always hidden and taken out of keyboard focus.
			txtNeedUserName.Visibility = Visibility.Hidden;
			hyperNeedUsername.Focusable = false;

			// Move keyboard focus onward to the next focusable element.
			MoveFocus(new TraversalRequest(FocusNavigationDirection.Next));
		}

		private void txtUserName_Populating(object sender, PopulatingEventArgs e)
		{
			if (AutoCompleteUserNames == null)
			{
				return;
			}
			// Filter by prefix. For example, with names alice, albert and bob and the text "al",
			// the list becomes alice and albert. StartsWith(string) is case-sensitive, so "Al"
			// would match neither.
			txtUserName.ItemsSource = AutoCompleteUserNames.Where(x => x.StartsWith(txtUserName.Text)).ToList();
			txtUserName.PopulateComplete();
		}

		private void btnOk_Click(object sender, RoutedEventArgs e)
		{
			// Both fields must be non-empty; otherwise a message box is shown and no event fires.
			if (!string.IsNullOrEmpty(txtUserName.Text) && !string.IsNullOrEmpty(txtPassword.Password))
			{
				// The backing fields are refreshed even when Login has no subscribers. UserName
				// holds the text after SQLHelper.MakeSQLStatementSafeNoQuotes, which can differ
				// from what was typed.
				userName = SQLHelper.MakeSQLStatementSafeNoQuotes(txtUserName.Text);
				password = txtPassword.Password;

				if (Login != null)
				{
					UIHelper.HideTouchKeyboard();

					EventArgs q = new EventArgs();
					Login(this, q);
				}
			}
			else
			{
				UIHelper.HideTouchKeyboard();

				MessageBox.Show(AuthControlResources.Strings.UsernameAndPasswordRequired);
			}
		}

		private void btnCancel_Click(object sender, RoutedEventArgs e)
		{
			// With no subscribers, a Cancel click does nothing, not even hiding the touch
			// keyboard.
			if (Cancel != null)
			{
				UIHelper.HideTouchKeyboard();

				EventArgs q = new EventArgs();
				Cancel(this, q);
			}
		}

		private void imgLogo_MouseDown(object sender, MouseButtonEventArgs e)
		{
			Process.Start("http://vendor.example/");
		}

		private void hyperNeedUsername_Click(object sender, RoutedEventArgs e)
		{
			if (NeedAUsername != null)
			{
				UIHelper.HideTouchKeyboard();

				// Passes the hyperlink and its RoutedEventArgs through, whereas Login and Cancel
				// pass this control and empty EventArgs.
				NeedAUsername(sender, e);
			}
		}

		private void hyperForgotPassword_Click(object sender, RoutedEventArgs e)
		{
			if (ForgotPassword != null)
			{
				UIHelper.HideTouchKeyboard();

				ForgotPassword(sender, e);
			}

		}

		private void txtUserName_GotFocus(object sender, RoutedEventArgs e)
		{
			// The on-screen keyboard appears only on machines that UIHelper reports as
			// touch-enabled.
			if (UIHelper.IsTouchEnabledMachine())
			{
				UIHelper.DisplayTouchKeyboard(UIHelper.TouchKeyboardLayout.USEnglish);
			}
		}

		private void txtPassword_GotFocus(object sender, RoutedEventArgs e)
		{
			if (UIHelper.IsTouchEnabledMachine())
			{
				UIHelper.DisplayTouchKeyboard(UIHelper.TouchKeyboardLayout.USEnglish);
			}
		}



		private void chkBoxRemote_Checked(object sender, RoutedEventArgs e)
		{
			HandleRemoteCheckBox();
		}

		private void chkBoxLocal_Checked(object sender, RoutedEventArgs e)
		{
			HandleLocalCheckBox();
		}

		private void chkBoxLocal_Unchecked(object sender, RoutedEventArgs e)
		{
			HandleLocalCheckBox();
		}

		private void chkBoxRemote_Unchecked(object sender, RoutedEventArgs e)
		{
			HandleRemoteCheckBox();
		}


		private void HandleRemoteCheckBox()
		{
			// IsChecked is a bool?, so an indeterminate (null) state counts as unchecked.
			if (chkBoxRemote.IsChecked != null && (bool)chkBoxRemote.IsChecked)
			{
				_remoteChecked = true;
			}
			else
			{
				_remoteChecked = false;
			}
		}

		private void HandleLocalCheckBox()
		{
			if (chkBoxLocal.IsChecked != null && (bool)chkBoxLocal.IsChecked)
			{
				_localChecked = true;
			}
			else
			{
				_localChecked = false;
			}
		}

		#endregion ui handlers

	}
}
