/*
 * Shows pricing and multi-level bill-of-materials viewers for a window group, and moves a unit in
 * or out of it through a compressed file or the clipboard. The pricing, BOM, export and
 * file-import paths run their slow work between caller-supplied wait-cursor callbacks. The restore
 * sits in a finally block, so an exception still brings the cursor back, and any dialog opens only
 * after the restore. Both import paths end in PerformImport, which reports the current and
 * incoming PK versions, wipes the window group and loads the new serialization.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using WeltaRia;
using WeltaRia.DEC.DECResources;
using WeltaRia.BusinessLogic;
using WeltaRia.DEC;

namespace WeltaRia.DEC
{
    public class DECFormShared
    {
        /// <summary>
        /// The switch callback returns an opaque token in Info, and the matching RestoreMouseCursor
        /// call receives that same token, so the caller decides what cursor state to save and
        /// restore.
        /// </summary>
        public delegate void SwitchToWaitCursor(out object Info);
        public delegate void RestoreMouseCursor(object Info);

        /// <summary>
        /// ExportConfigurationToFile zips with this value and ImportUnitFromFile unzips with it, so
        /// an exported file can be read back only while both use the same value.
        /// </summary>
        const string ZIP_PASSWORD = "ZIP_PASSWORD_PLACEHOLDER";

        /// <summary>
		/// Show a form that allows the user to display the pricing of their unit
		/// </summary>
		public static void DisplayViewPricingForm(AWindowGroup WG, ParadigmPlusAppConfig ConfiguratorConfig, ConfiguratorAppObject ConfiguratorAppObject, bool ForUXConfigurator, DECFormShared.SwitchToWaitCursor SwitchToWaitCursorDelegate, DECFormShared.RestoreMouseCursor RestoreMouseCursorDelegate)
        {
            object oWaitCursor;
            string sResult;

            SwitchToWaitCursorDelegate(out oWaitCursor);
            try
            {
                sResult = WeltaRia.BusinessLogic.BusinessLogicDEC.GetPricingDisplayText(WG, ConfiguratorConfig, ConfiguratorAppObject, ForUXConfigurator);
            }
            finally
            {
                RestoreMouseCursorDelegate(oWaitCursor);
            }


            // Display the message in a dialog box.
            ViewBom viewBomForm = new ViewBom(sResult, DECResources.Strings.ViewPriceFormCaption);
            // Shown modally and without a taskbar entry, after the cursor has been restored.
            viewBomForm.ShowInTaskbar = false;
            viewBomForm.ShowDialog();
        }

        public static void DisplayMultiLevelBOMViewer(AWindowGroup WindowGroup, ParadigmPlusAppConfig ConfiguratorAppConfig, ConfiguratorAppObject ConfiguratorAppObject, bool ForUXConfigurator, DECFormShared.SwitchToWaitCursor SwitchToWaitCursorDelegate, DECFormShared.RestoreMouseCursor RestoreMouseCursorDelegate)
        {
            object oWaitCursor;
            List<MultilevelBomWrapper> Wrappers = null;
            MultilevelBomViewer frmMultiLevelBomViewer = null;

            SwitchToWaitCursorDelegate(out oWaitCursor);
            try
            {
                Wrappers = WeltaRia.BusinessLogic.BusinessLogicDEC.GetNewMultiLevelBOM(WindowGroup, ConfiguratorAppConfig, ConfiguratorAppObject, ForUXConfigurator);
            }
            finally
            {
                RestoreMouseCursorDelegate(oWaitCursor);
            }

            // Reached only when the BOM call did not throw; the viewer also gets the scheduler
            // connection string and the user's Manufacturer setting alongside the wrappers.
            frmMultiLevelBomViewer = new MultilevelBomViewer(new MultiLevelBomViewerParameters { Wrappers = Wrappers, SchedulerConnectionString = ConfiguratorAppConfig.CenterpointConnectionString, InternalUser = ConfiguratorAppObject.User.Manufacturer });
            frmMultiLevelBomViewer.ShowDialog();
        }

		/// <summary>
		/// Export the unit to a file specified by the user.
		/// </summary>
        public static void ExportConfigurationToFile(AWindowGroup WindowGroup, DECFormShared.SwitchToWaitCursor SwitchToWaitCursorDelegate, DECFormShared.RestoreMouseCursor RestoreMouseCursorDelegate, int PKVersion)
		{
			SaveFileDialog SaveDialog = new SaveFileDialog();
			SaveDialog.InitialDirectory = ".";
			SaveDialog.Filter = WeltaRia.BusinessLogic.Resources.Strings.PPXFilesFilter;
			SaveDialog.FilterIndex = 1;
			SaveDialog.OverwritePrompt = true;
			SaveDialog.RestoreDirectory = true;
			SaveDialog.FileName = "export.PPX";

			if (SaveDialog.ShowDialog() == DialogResult.OK)
			{
				object oWaitCursor;
				SwitchToWaitCursorDelegate(out oWaitCursor);
				try
				{
					// The window group's serialization for PKVersion is compressed with
					// ZIP_PASSWORD before anything is written to disk.
					byte[] bData = ZALDETIA.CommonLibrary.Zip.ZipData(WindowGroup.GetSerialization(true, true, PKVersion), ZIP_PASSWORD);
					
					// OpenOrCreate keeps an existing file's contents, so SetLength(0) truncates it
					// first; without that, a shorter export would leave old bytes after the new
					// data.
					FileStream fs = new FileStream(SaveDialog.FileName, FileMode.OpenOrCreate);
					fs.SetLength(0);
					BinaryWriter BW = new BinaryWriter(fs);
					BW.Write(bData);
					BW.Close();
					fs.Close();

                    WindowGroup.CalcMullWindowGroups(false);
				}
				finally
				{
					RestoreMouseCursorDelegate(oWaitCursor);
				}
			}
		}

		/// <summary>
		/// Import a unit from an external file.  The file is a compressed and encrypted text file.
		/// </summary>
		/// <returns>Returns whether user did import unit</returns>
		public static bool ImportUnitFromFile(AWindowGroup WindowGroup, DECFormShared.SwitchToWaitCursor SwitchToWaitCursorDelegate, DECFormShared.RestoreMouseCursor RestoreMouseCursorDelegate, int PKVersion)
		{
            bool bImported = false;
			OpenFileDialog OpenDialog = new OpenFileDialog();
			OpenDialog.InitialDirectory = ".";
			OpenDialog.Filter = WeltaRia.BusinessLogic.Resources.Strings.PPXFilesFilter;
			OpenDialog.FilterIndex = 1;
			OpenDialog.RestoreDirectory = true;
			OpenDialog.CheckFileExists = true;
			OpenDialog.CheckPathExists = true;
			if (OpenDialog.ShowDialog() == DialogResult.OK)
			{
				string UnitConfiguration;
				object oWaitCursor;
				SwitchToWaitCursorDelegate(out oWaitCursor);
				try
				{
                    // The whole file is read into memory and unzipped to the unit's serialization
                    // string; if reading or unzipping throws, PerformImport is never reached.
                    UnitConfiguration = ZALDETIA.CommonLibrary.Zip.UnZipData(File.ReadAllBytes(OpenDialog.FileName), ZIP_PASSWORD);
				}
				finally
				{
					RestoreMouseCursorDelegate(oWaitCursor);
				}
                // Called outside the try, so the normal cursor is back before PerformImport shows
                // its message box.
                PerformImport(WindowGroup, PKVersion, UnitConfiguration);
                // Set only after PerformImport returns; cancelling the dialog returns false and
                // leaves the window group untouched.
                bImported = true;
			}
            return bImported;
		}

        public static void ImportUnitFromClipboard(AWindowGroup WindowGroup, int PKVersion)
        {
            // Reads the clipboard as text; when it holds no string the result is null and the
            // method returns without touching the window group.
            string UnitConfiguration = (string)Clipboard.GetDataObject().GetData(typeof(string));
            if (UnitConfiguration == null)
                return;
            
            PerformImport(WindowGroup, PKVersion, UnitConfiguration);
        }

        private static void PerformImport(AWindowGroup WindowGroup, int PKVersion, string UnitConfiguration)
        {
            // The version message is informational only: the import continues once it is
            // dismissed, whatever the two versions are. ClearAllData runs before LoadSerialization
            // so nothing from the previous unit carries into the loaded one.
            MessageBox.Show(WeltaRia.BusinessLogic.Resources.Strings.CurrentPKVersion + PKVersion.ToString() + System.Environment.NewLine +
                            WeltaRia.BusinessLogic.Resources.Strings.UnitPKVersion + WeltaRia.WindowGroup.GetUnitPKVersion(UnitConfiguration).ToString() + System.Environment.NewLine);

            // Now delete all information about the current unit.
            WindowGroup.ClearAllData();
            // Pass in the string to be loaded.
            WindowGroup.LoadSerialization(UnitConfiguration, false);
        }
	}
}
