#region Using Directives
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.IO;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using ZALDETIA.Errorhandler;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.BusinessLogic;
#endregion

namespace WeltaRia.DECGraphic.Steps
{
	#region StepsConfiguratorWindow
	/// <summary>
	/// Interaction logic for StepsConfigurator.xaml
	/// </summary>
	public partial class StepsConfiguratorWindow : System.Windows.Window, IDisposable, IConfigurationDEC
	{
		private StepsConfiguratorControl UnitConfiguratorControl;

		private CombinedProductSelectionAndDECConfiguration _configInfo;

		/// <summary>
        /// Is Subconfigurator is not used by Steps (yet), but here for interface compliance
        /// </summary>
		public bool IsSubconfigurator { get { return false; } set { } }

		// Define dependency properties so these can be bound to
		public static readonly DependencyProperty IsSubconfiguratorProperty = DependencyProperty.Register("StepsIsSubconfigurator", typeof(bool), typeof(StepsConfiguratorWindow));
		public static readonly DependencyProperty BehindSubconfiguratorProperty = DependencyProperty.Register("StepsBehindSubconfigurator", typeof(bool), typeof(StepsConfiguratorWindow));
		/// <summary>
		/// Gets or sets if the window is BehindSubconfigurator
		/// </summary>
		public bool BehindSubconfigurator { get { return (bool)GetValue(BehindSubconfiguratorProperty); } set { SetValue(BehindSubconfiguratorProperty, value); } }

		/// <summary>
		/// Preferences for the Configurator.
		/// </summary>
		public ApplicationPrefs ConfiguratorPreferences { get; set; }

		/// <summary>
		/// Blank default constructor for steps configurator
		/// </summary>
		public StepsConfiguratorWindow()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Initializes a new instance of the StepsConfiguratorWindow form.
		/// </summary>
		/// <param name="configInfo">Configuration info</param>
		public StepsConfiguratorWindow(CombinedProductSelectionAndDECConfiguration configInfo, ConfigurationSessionContexts context) : this()
		{
			// Get the datatable stored info passed in through the service
			_configInfo = configInfo;
			
			string windowLocation = System.Reflection.Assembly.GetExecutingAssembly().Location;
			// Keeps only the folder part of the assembly path by cutting at the last backslash, so
			// the style dictionaries are looked up beside this assembly.
			windowLocation = windowLocation.Substring(0, windowLocation.LastIndexOf("\\"));
			Collection<ResourceDictionary> dicts = ZALDETIA.CommonLibrary.WPF.ResourceDictionaryManager.GetMergedResourceDictionaries(windowLocation, new List<string>() {"StepsResourceDictionary.xaml", "CustomStepsResourceDictionary.xaml" });
			// A null result means no dictionaries were loaded, and the window keeps only its own
			// resources.
			if (dicts != null)
			{
				foreach (ResourceDictionary dict in dicts)
				{
					this.Resources.MergedDictionaries.Add(dict);
				}
			}

			// The mask covers the whole window and starts hidden; it is shown only while a nested
			// unit configurator is open.
			rectStepConfiguratorMask.Visibility = Visibility.Collapsed;

			// Preferences come from a fixed subfolder under the application data path, so the path
			// must end in a separator before the folder names are appended.
			var path = _configInfo.MainDataAccess.AppMDBPath + "\\Configurators\\PP\\PP1\\";
			ConfiguratorPreferences = new ApplicationPrefs(path);
			ConfiguratorPreferences.Load();

			// The saved size and state apply only to the StepConfigurator layout; any other layout always
			// opens maximized.
			if (ConfiguratorPreferences.DECLayout != ApplicationPrefs.DECFormLayouts.StepConfigurator)
			{
				this.WindowState = WindowState.Maximized;
			}
			else
			{
				// Opens maximized if it was saved maximized, if the app config forces it, or if
				// size preservation is off; only otherwise is the saved size restored.
				this.WindowState = (ConfiguratorPreferences.DECMaximized || _configInfo.ConfiguratorAppConfig.AlwaysMaximizeConfigurator || !(ConfiguratorPreferences.PreserveConfiguratorSize)) ? WindowState.Maximized : WindowState.Normal;
				if (this.WindowState == WindowState.Normal)
				{
					this.Height = ConfiguratorPreferences.DECSize.Height;
					this.Width = ConfiguratorPreferences.DECSize.Width;
				}
			}
		
			// This null check on _configInfo comes after _configInfo has already been dereferenced
			// above, so it only guards FormIcon.
			if (_configInfo != null && _configInfo.FormIcon != null)
			{
				SetIconFromWinFormsIcon(_configInfo.FormIcon);
			}

			// Runs last, after the resources are merged, so the control receives the full merged
			// dictionary collection.
			stepsConfiguratorControl.Initialize(_configInfo, null, context, this, this.Resources.MergedDictionaries);
		}

		public void SetIconFromWinFormsIcon(System.Drawing.Icon WinFormsIcon)
		{
			// Converts the Windows Forms icon to PNG bytes and rewinds the stream so the WPF
			// decoder reads it from the start.
			MemoryStream MSOne = new MemoryStream();
			WinFormsIcon.ToBitmap().Save(MSOne, System.Drawing.Imaging.ImageFormat.Png);

			MSOne.Seek(0, SeekOrigin.Begin);

			this.Icon = new PngBitmapDecoder(MSOne, BitmapCreateOptions.None, BitmapCacheOption.Default).Frames[0];
		}



		/// <summary>
		/// Property that returns true if the user successfully exited the configurator by finishing the unit.
		/// </summary>
		public bool? FormWasAccepted
		{
			get
			{
				return this.stepsConfiguratorControl.FormWasAccepted;
			}
		}

		public void DisplayErrorHandlerForm(Exception ex)
		{
			using (ErrorHandler handler = new ErrorHandler(ex))
			{ 
				handler.ShowDialog();
			}
		}

		/// <summary>
		/// Only one nested configurator is tracked; adding another replaces the reference but
		/// leaves the earlier control in the grid.
		/// </summary>
		public void AddUnitConfigurator(StepsConfiguratorControl UnitConfigurator)
		{
			UnitConfiguratorControl = UnitConfigurator;

			this.Dispatcher.Invoke(new Action(() => { stepsConfiguratorControl.IsEnabled = false; } ));
			// Added after the mask in the grid, so it draws above the mask while the main control
			// underneath is disabled.
			this.grdStepWindow.Children.Add(UnitConfigurator);
			rectStepConfiguratorMask.Visibility = Visibility.Visible;
		}

		public void CloseUnitConfigurator()
		{
			// The field is cleared before removal and disposal, so a second call finds null and
			// does nothing.
			StepsConfiguratorControl CurrentUnitConfigurator = UnitConfiguratorControl ;
			if (CurrentUnitConfigurator != null)
			{
				UnitConfiguratorControl = null;
				this.grdStepWindow.Children.Remove(CurrentUnitConfigurator);
				this.Dispatcher.Invoke(new Action(() => { stepsConfiguratorControl.IsEnabled = true; }));
				rectStepConfiguratorMask.Visibility = Visibility.Collapsed;
				// Notified after the nested control is removed and the main control is re-enabled,
				// and before the nested control is disposed.
				stepsConfiguratorControl.OnCloseUnitConfigurator(CurrentUnitConfigurator);
				CurrentUnitConfigurator.Dispose();
			}
		}

		/// <summary>
		/// Dispose the owned objects of this form.
		/// </summary>
		public void Dispose()
		{
			if (this.stepsConfiguratorControl != null)
			{
				this.stepsConfiguratorControl.Dispose();
			}
		}

		/// <summary>
		/// Called when the Configurator Form is closing.  Performs any save operations that need to be performed.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		/// 
		private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			

			// Asks for confirmation only when the unit is unfinished and editable; answering
			// anything other than Yes cancels the close, and nothing is saved.
			if (!stepsConfiguratorControl.FormIsFinished && !_configInfo.ReadOnly)
			{
				System.Windows.Forms.Form EscapePromptForm = new ZALDETIA.CommonLibrary.ZALDETIAMessageBox(WeltaRia.DECGraphic.DecGraphicResources.Strings.ConfiguratorEscapePrompt, Strings.CloseConfigurator, System.Windows.Forms.MessageBoxButtons.YesNo);
				EscapePromptForm.ShowDialog();
				if (EscapePromptForm.DialogResult != System.Windows.Forms.DialogResult.Yes)
				{
					e.Cancel = true;
					return;
				}
			}

			// The closing and closed handlers both run here, before the window settings are saved.
			this.stepsConfiguratorControl.HandleWindowClosing();
			this.stepsConfiguratorControl.HandleWindowClosed();
			try
			{
				ConfiguratorPreferences.HasDECFormSettings = true;
				ConfiguratorPreferences.DECMaximized = this.WindowState == WindowState.Maximized;
				// The size is rounded to whole pixels; when the window is maximized this records
				// the maximized size.
				ConfiguratorPreferences.DECSize = new System.Drawing.Size(Convert.ToInt32(this.Width), Convert.ToInt32(this.Height));
				ConfiguratorPreferences.Save();
			}
			catch
			{
				//catching all exceptions here so no unhandled exception will be generated
			}
		}
	}
	#endregion // StesConfiguratorWindow
}
