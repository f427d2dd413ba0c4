/*
 * Hosts a modal dialog for editing one part line. The constructor merges extra resource
 * dictionaries, attaches the window to a native owner when a handle is given, and binds an
 * EditLineContext built from the part. The caller shows the dialog, reads the result set by the OK
 * or Cancel handler, and then takes the edited part from UpdatedPart.
 */
using ZALDETIA.PartsConfigurator;
using ZALDETIA.PartsConfigurator.Data;
using System;
using System.IO;
using System.Reflection;
using System.Windows;
using PartSelectorUI.resources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.WPF;

namespace PartSelectorUI
{
	public partial class EditLine : Window
	{
		private EditLineContext _editLineContext;

		public EditLine(PartsAppConfig partsAppConfig, IDataAccess dataAccess, string partsImagePath, Part part, IntPtr parentHandle, bool alwaysHidPrice)
		{
			InitializeComponent();

			// Both dictionary files are looked for in the folder of the running assembly; when
			// null comes back, nothing is merged and the window keeps its own resources.
			var resourceDicts = ResourceDictionaryManager.GetMergedResourceDictionaries(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), new System.Collections.Generic.List<string>() { "PartsResourceDictionary.xaml", "CustomPartsResourceDictionary.xaml" });

			if (resourceDicts != null)
			{
				foreach (var resource in resourceDicts)
					Resources.MergedDictionaries.Add(resource);
			}

			//Set owner
			if (parentHandle != IntPtr.Zero)
				UIHelper.SetWPFWindowWithParentHandle(this, parentHandle);

			_editLineContext = new EditLineContext(partsImagePath, part, alwaysHidPrice, partsAppConfig.EnableFractionalQuantityParts);
			this.DataContext = _editLineContext;
			buttonOK.Content = Strings.Accept;
			buttonCancel.Content = Strings.Cancel;

			Title = Strings.EditLine;
		}

		public Part UpdatedPart => _editLineContext.SelectedPart.UpdatedPart;

		#region events

		private void buttonOK_Click(object sender, System.Windows.RoutedEventArgs e)
		{
			// In WPF, setting DialogResult works only while the window was opened with ShowDialog;
			// otherwise it throws InvalidOperationException.
			DialogResult = true;
			Close();
		}

		private void buttonCancel_Click(object sender, System.Windows.RoutedEventArgs e)
		{
			DialogResult = false;
			Close();
		}

		#endregion events
	}
}
