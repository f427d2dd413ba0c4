/*
 * Shows the PK tests of one test group in a checkable list and lets the user add, edit, delete,
 * copy, move, import, export, re-price and run them. The constructor stores the group and its
 * context (client, configurator type and class, business and market segment, brand filtering),
 * which every handler then passes to the dialogs and data-access calls it opens. Each handler that
 * changes stored tests ends by calling LoadData, which rebuilds the list from the database.
 * Toolbar actions act either on the single selected row (edit, copy) or on the checked rows (move,
 * run, export, update). List items carry limited test data in their Tag, so handlers that need
 * full data reload each test by its ID first.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using System.Collections.Generic;
using ZALDETIA.PKTesting.EDI;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.PKTesting
{
	/// <summary>
	/// Each LoadData pass fills one list row per visible test, with columns in a fixed order: ID,
	/// name, price, PK version, brand ID and EDI flag.
	/// </summary>
	public class FormPKTests : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Testing.htm";
		/// <summary>
		/// The zip export writes with this password and the zip import reads with it, so both sides
		/// must use the same value.
		/// </summary>
		private const string cPassword = "<ZIP_PASSWORD>";
		private clsApplicationObject oAppObject;
		/// <summary>
		/// ID of the group being shown; new, imported and moved-in tests are assigned to it, and
		/// LoadData lists only its tests.
		/// </summary>
		private int iGroupID;
		private PKTestGroup m_oGroup;
		/// <summary>
		/// Looked up from the group ID in the constructor; the import's name-clash check searches
		/// within this client.
		/// </summary>
		private Guid m_gClientID;
		private BusinessSegment m_oBusinessSeg;
		private string m_sMarketSegID;
		private ConfiguratorTypes eType;
		/// <summary>
		/// Index of the column last sorted; with m_eSortOrder it decides whether the next click on
		/// a header flips the direction or starts again at ascending.
		/// </summary>
		private int m_iColumn;
		private SortOrder m_eSortOrder;
		/// <summary>
		/// Sort type per column index, matching the order in which LoadData adds sub-items; indexes
		/// past the end fall back to string.
		/// </summary>
		private Type[] m_oTypes;
		private ConfiguratorClasses m_oConfiguratorClass;
		/// <summary>
		/// When set, LoadData hides tests whose brand is not among the user's brand IDs, and the
		/// flag is handed on to every dialog opened here.
		/// </summary>
		private bool m_bEnableBrandFiltering;
		private AProgrammingPoints m_oProgrammingPoints;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Button butRunTest;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Panel panel4;
		private System.Windows.Forms.ListView listViewTests;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.Button butDelsectAll;
		private System.Windows.Forms.Button butSelectAll;
		private System.Windows.Forms.ColumnHeader columnHeader4;
		private ToolStrip toolStrip1;
		private ToolStripButton tsbAdd;
		private ToolStripButton tsbEdit;
		private ToolStripButton tsbDelete;
		private ToolStripButton tsbCopy;
		private ToolStripSeparator toolStripSeparator1;
		private ToolStripButton tsbMove;
		private ToolStripSeparator toolStripSeparator2;
		private ToolStripSplitButton tsbImport;
		private ToolStripMenuItem tsbImportEDI;
		private ToolStripMenuItem tsbImportZip;
		private ToolStripSeparator toolStripSeparator3;
		private ToolStripButton tsbUpdatePK;
		private ToolStripSplitButton tsbExport;
		private ToolStripMenuItem tsbExportText;
		private ToolStripMenuItem tsbExportZip;
		private System.Windows.Forms.ColumnHeader colBrand;
		private System.Windows.Forms.ColumnHeader colEDI;
		private ToolStripButton btnCoverageMap;
		private ToolStripSeparator toolStripSeparator4;

		#region Toolstrip events
		/// <summary>
		/// Builds a blank test in this group and stores it only if the edit dialog returns OK.
		/// </summary>
		private void tsbAdd_Click(object sender, EventArgs e)
		{
			if (CancelEditDueToWarning())
			{
				return;
			}
			CommonLibrary.PKTest oTest = new PKTest();
			oTest.SyncPrice = true;
			oTest.PKTestGroupID = iGroupID;
			FormEditPKtest oForm = new FormEditPKtest(this.Icon, oAppObject, oTest,
				this.eType, m_oBusinessSeg, m_sMarketSegID, m_oConfiguratorClass, m_bEnableBrandFiltering);

			// If the new dialog already reports Cancel right after construction, it is never
			// shown.
			if (oForm.DialogResult == DialogResult.Cancel)
			{
				return;
			}

			if (oForm.ShowDialog(this) == DialogResult.OK)
			{
				oAppObject.PKTestDataAccess.AddPKTest(oTest);
				LoadData();
			}
		}

		/// <summary>
		/// Works only when exactly one row is selected, and reloads that test in full because the
		/// row's Tag holds limited data.
		/// </summary>
		private void tsbEdit_Click(object sender, EventArgs e)
		{
			if (this.listViewTests.SelectedItems.Count == 1)
			{
				if (CancelEditDueToWarning())
				{
					return;
				}
				CommonLibrary.PKTest oTest = oAppObject.PKTestDataAccess.GetPKTest(((CommonLibrary.PKTest)this.listViewTests.SelectedItems[0].Tag).PKTestID);
				//START: Nomenclature Integration
				if (oTest.BaselineSessionID > -1
					&& System.Windows.Forms.DialogResult.No == MessageBox.Show("You are editing a Test Case that has a baseline assigned. This could invalidate your baseline information. Are you sure you want to continue?", "Editing a Baseline Test Case", MessageBoxButtons.YesNo))
				{
					return;
				}

				// Nomenclature result data is attached only when some exists, so the edit form
				// sees the same data an export would carry.
				NomenclaturePKTestResultData oNTRD = oAppObject.PKTestDataAccess.GetNomenclatureTestResultData(oTest.PKTestID);

				if (oNTRD != null)
				{
					oTest.NomenclaturePKTestData = oNTRD;
				}
				//END: Nomenclature Integration

				FormEditPKtest oForm = new FormEditPKtest(this.Icon, oAppObject, oTest, this.eType,
					m_oBusinessSeg, m_sMarketSegID, m_oConfiguratorClass, m_bEnableBrandFiltering);

				if (oForm.DialogResult == DialogResult.Cancel)
				{
					return;
				}

				if (oForm.ShowDialog(this) == DialogResult.OK)
				{
					// Saving uses the same AddPKTest call as adding; the test keeps its existing
					// PKTestID here.
					oAppObject.PKTestDataAccess.AddPKTest(oTest);
					LoadData();
				}
			}

		}

		/// <summary>
		/// Deletes every selected row's test one by one, then reloads; the wait cursor is reset in
		/// the finally block even if a delete throws.
		/// </summary>
		private void tsbDelete_Click(object sender, EventArgs e)
		{
			if (this.listViewTests.SelectedItems.Count > 0)
			{
				if (CancelEditDueToWarning())
				{
					return;
				}
				if (ZALDETIABox.Show(PKTestingResources.Strings.DeleteSelectedTestCases, PKTestingResources.Strings.Delete, MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
				{
					try
					{
						this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
						foreach (ListViewItem oItem in this.listViewTests.SelectedItems)
						{
							CommonLibrary.PKTest oTest = (CommonLibrary.PKTest)oItem.Tag;
							oAppObject.PKTestDataAccess.DeletePKTest(oTest.PKTestID);
						}
					}
					finally
					{
						this.Cursor = System.Windows.Forms.Cursors.Default;
					}

					LoadData();
				}
			}
		}

		/// <summary>
		/// Reloads the selected test in full, and the copy dialog may rename it and pick another
		/// group.
		/// </summary>
		private void tsbCopy_Click(object sender, EventArgs e)
		{
			if (this.listViewTests.SelectedItems.Count == 1)
			{
				CommonLibrary.PKTest oTest = oAppObject.PKTestDataAccess.GetPKTest(((CommonLibrary.PKTest)this.listViewTests.SelectedItems[0].Tag).PKTestID);
				FormCopyTest copyTest = new FormCopyTest(this.Icon, oTest.Name, oTest.PKTestGroupID, oAppObject, "Copy", eType, m_oBusinessSeg.ID, m_sMarketSegID, m_oConfiguratorClass, m_bEnableBrandFiltering);
				if (copyTest.ShowDialog(this) == DialogResult.OK)
				{
					// An ID of -1 is what the other paths here also set before AddPKTest when a
					// test is to be stored as new; the baseline is cleared so the copy starts
					// without one.
					oTest.PKTestID = -1;
					oTest.Name = copyTest.TestName;
					oTest.PKTestGroupID = copyTest.TestGroupID;
					oTest.BaselineSessionID = null;
					oAppObject.PKTestDataAccess.AddPKTest(oTest);
					LoadData();
				}
			}
		}

		/// <summary>
		/// Moves the checked rows, not the selected ones, to the group chosen in the dialog; the
		/// name field is hidden since only the target group matters.
		/// </summary>
		private void tsbMove_Click(object sender, EventArgs e)
		{
			if (this.listViewTests.CheckedItems.Count > 0)
			{
				if (CancelEditDueToWarning())
				{
					return;
				}
				FormCopyTest copyTest = new FormCopyTest(this.Icon, "", iGroupID, oAppObject, "Move", eType, m_oBusinessSeg.ID, m_sMarketSegID, m_oConfiguratorClass, m_bEnableBrandFiltering);
				copyTest.ShowName = false;
				if (copyTest.ShowDialog(this) == DialogResult.OK)
				{
					foreach (ListViewItem oItem in this.listViewTests.Items)
					{
						if (oItem.Checked)
						{
							oAppObject.PKTestDataAccess.MovePKTest(((CommonLibrary.PKTest)oItem.Tag).PKTestID, copyTest.TestGroupID);
						}
					}
					LoadData();
				}
			}
		}

		/// <summary>
		/// Several files may be picked; all are handed to the EDI helper in one call for this
		/// group, then the list is reloaded.
		/// </summary>
		private void tsbImportEDI_Click(object sender, EventArgs e)
		{
			if (CancelEditDueToWarning())
			{
				return;
			}

			OpenFileDialog importFileDialog = new OpenFileDialog();
			importFileDialog.Multiselect = true;
			
			if (importFileDialog.ShowDialog() != DialogResult.Cancel)
			{
				List<string> FilesCollection = new List<string>();
				FilesCollection.AddRange(importFileDialog.FileNames);
                
				EDIPKTestingParserHelper.Import(FilesCollection, iGroupID, false, oAppObject);
				LoadData();
			}
		}

		/// <summary>
		/// Imports a password-protected zip of serialized tests into this group, asking per clash
		/// what to do with tests whose ID or name already exists.
		/// </summary>
		private void tsbImportSaveTests_Click(object sender, EventArgs e)
		{
			bool bError = false;
			if (CancelEditDueToWarning())
			{
				return;
			}

			OpenFileDialog importFileDialog = new OpenFileDialog();
			importFileDialog.CheckFileExists = true;
			importFileDialog.Multiselect = false;
			importFileDialog.Filter = "ZIP files (*.zip)|*.zip|All Files (*.*)|*.*";
			importFileDialog.FilterIndex = 1;
			importFileDialog.RestoreDirectory = true;
			if (importFileDialog.ShowDialog() == DialogResult.OK)
			{
				// Unzipping extracts any *.pk entry next to the zip; a file named as the zip plus
				// ".pk" appearing there marks a group export, which this form rejects and then
				// deletes.
				string sOldFile = importFileDialog.FileName + ".pk";
				//Unzip that dawg
				Zip.UnZipFile(importFileDialog.FileName, Path.GetDirectoryName(importFileDialog.FileName), cPassword, new string[] { "*.pk" });
				if (File.Exists(sOldFile))
				{
					//The old one was an export of the group and not all tests.
					bError = true;
					File.Delete(sOldFile);
				}
				string sData = null;
				if (!bError)
				{
					// The whole zip is read into memory and unzipped to text, which must begin
					// with the PKTests root element to be accepted.
					sData = Zip.UnZipData(GetFile(importFileDialog.FileName), cPassword);
					if (!sData.StartsWith("<PKTests>"))
					{
						bError = true;
					}
				}
				if (bError)
				{
					MessageBox.Show(this, "Unable to import selected file.\nIt's very likely the file you are trying to import is a Test Group export. Please go back to the Groups and try the import.",
						this.Text);
					return;
				}

				PKTestList oTests = new PKTestList();
				oTests.LoadSerialization(sData);
				//'Select Brand for the Imported PK Tests
				
				int selectedBrandID = -1;

				// When the configuration asks for it and the file holds tests, one brand picked by
				// the user is applied to every imported test; cancelling the picker leaves the
				// brands from the file.
				if (oAppObject.AppConfig.SelectBrandOnImportPKTest)
				{
                    if (oTests.Count > 0)
					{
						Cursor.Current = Cursors.WaitCursor;
						Guid configClientID = m_oGroup.ClientID;
                        ConfiguratorTypes configType = m_oGroup.ConfiguratorType;

						ConfiguratorStruct configuratorStruct = oAppObject.LocalDataAccess.GetNewestVersion(oAppObject.LocalDataAccess.GetConfiguratorID(configType), true, false);

                        Brand oBrand = CommonFunctions.SelectBrand(this, oAppObject, configClientID, configuratorStruct, m_bEnableBrandFiltering);

                        if (oBrand != null)
                        {
                            selectedBrandID = oBrand.BrandID;
                        }
                    }
                }

				// The chosen clash action and the remember flag live outside the loop, so a
				// remembered choice carries over to later clashes of either kind, by ID or by
				// name.
				bool bRememberImportAction = false;
				ImportActions oImportAction = ImportActions.OverWrite;
				foreach (PKTest oTest in oTests)
				{
					oTest.PKTestGroupID = iGroupID;
				    if (selectedBrandID > -1)
				    {
				        oTest.BrandID = selectedBrandID;
				    }
                    
					// ID clash: OverWrite stores the incoming test under the existing ID,
					// SaveAsNew stores it with ID -1, Skip moves to the next test.
					if (oAppObject.PKTestDataAccess.PKTestExists(oTest.PKTestID))
					{
						PKTest oPrevTest = oAppObject.PKTestDataAccess.GetPKTest(oTest.PKTestID);
						bool bGoodImportAction = false;
						if (!bRememberImportAction)
						{
							string sMessage = "A PK test with this ID (" + oTest.PKTestID.ToString() + ") already exists in the DB with a name of " + oPrevTest.Name + ". The name of the PK test being imported is " + oTest.Name + Environment.NewLine;
							FormImportPKTestAlreadyExists oForm = new FormImportPKTestAlreadyExists(this.Icon, sMessage, false);
							// If the clash dialog is not closed with OK, this test is left out and
							// the next one is checked.
							if (oForm.ShowDialog(this) == DialogResult.OK)
							{
								bGoodImportAction = true;
								oImportAction = oForm.ImportAction;
								bRememberImportAction = oForm.RememberImportAction;
							}
						}
						else
						{
							bGoodImportAction = true;
						}

						if (bGoodImportAction)
						{
							switch (oImportAction)
							{
								case ImportActions.Skip:
									continue;
								case ImportActions.OverWrite:
									oAppObject.PKTestDataAccess.AddPKTest(oTest);
									break;
								case ImportActions.SaveAsNew:
									oTest.PKTestID = -1;
									oAppObject.PKTestDataAccess.AddPKTest(oTest);
									break;
							}
						}
					}
					else
					{
						//Check to see if the Name already exists
						if (oAppObject.PKTestDataAccess.PKTestExists(oTest.Name, m_gClientID))
						{
							bool bGoodImportAction = false;
							if (!bRememberImportAction)
							{
								string sMessage = "A PK test with this name already exists in the DB: " + oTest.Name + "." + Environment.NewLine;
								FormImportPKTestAlreadyExists oForm = new FormImportPKTestAlreadyExists(this.Icon, sMessage, false);
								if (oForm.ShowDialog(this) == DialogResult.OK)
								{
									bGoodImportAction = true;
									oImportAction = oForm.ImportAction;
									bRememberImportAction = oForm.RememberImportAction;
								}
							}
							else
							{
								bGoodImportAction = true;
							}

							if (bGoodImportAction)
							{
								switch (oImportAction)
								{
									case ImportActions.Skip:
										continue;
									case ImportActions.OverWrite:
										// For a name clash, the test found by name in this group
										// gives up its ID to the incoming one; with none there,
										// the incoming test is stored as new.
										PKTest oPrevTest = oAppObject.PKTestDataAccess.GetPKTest(oTest.Name, iGroupID);
										oTest.PKTestID = oPrevTest != null ? oPrevTest.PKTestID : -1;
										oAppObject.PKTestDataAccess.AddPKTest(oTest);
										break;
									case ImportActions.SaveAsNew:
										oTest.PKTestID = -1;
										oAppObject.PKTestDataAccess.AddPKTest(oTest);
										break;
								}
							}
						}
						else
						{
							oTest.PKTestID = -1;
							oAppObject.PKTestDataAccess.AddPKTest(oTest);
						}
					}
				}
				LoadData();
			}
		}
		/// <summary>
		/// Needs at least one checked row; the whole list view is passed on so the update step can
		/// read which rows are checked.
		/// </summary>
		private void tsbUpdatePK_Click(object sender, EventArgs e)
		{
			if (this.listViewTests.CheckedItems.Count > 0)
			{
				UpdatePKTestCases frmUpdate = new UpdatePKTestCases(this.Icon, oAppObject, eType, false);

				//This procedure calculates the new PK info for each test case, 
				//and saves it to the DB if the test case passes the test.

				frmUpdate.UpdateTestCases(this.listViewTests);
				LoadData();
			}

			else
			{
				MessageBox.Show(this, "At least one test case must be selected.", this.Text);

			}
		}

		/// <summary>
		/// Exports the checked tests, fully reloaded with nomenclature data, as text built by the
		/// export helper.
		/// </summary>
		private void tsbExportText_Click(object sender, EventArgs e)
		{
			if (this.listViewTests.CheckedItems.Count > 0)
			{
				SaveFileDialog exportFileDialog = new SaveFileDialog();
				exportFileDialog.InitialDirectory = ".";
				exportFileDialog.Filter = "Text files (*.txt)|*.txt|All Files (*.*)|*.*" ;
                exportFileDialog.FilterIndex = 1;
				exportFileDialog.AddExtension = true;
                exportFileDialog.OverwritePrompt = true;
                exportFileDialog.RestoreDirectory = true;
				if (exportFileDialog.ShowDialog(this) == DialogResult.OK)
				{
					string text = ExportToTextHelper.ExportToText(GetTests());

                    // Encoding.ASCII writes any character outside ASCII as '?'.
                    Byte[] dataBytes = System.Text.Encoding.ASCII.GetBytes(text);
                    this.SaveFile(exportFileDialog.FileName, dataBytes);
                }
			}
		}

		/// <summary>
		/// Collects the checked tests in full, attaches nomenclature data, serializes them and zips
		/// the result with the shared password, the format the zip import reads back.
		/// </summary>
		private void tsbExportZip_Click(object sender, EventArgs e)
		{
			if (this.listViewTests.CheckedItems.Count > 0)
			{
				SaveFileDialog exportFileDialog = new SaveFileDialog();
                exportFileDialog.InitialDirectory = ".";
                exportFileDialog.Filter = "ZIP files (*.zip)|*.zip|All Files (*.*)|*.*";
                exportFileDialog.FilterIndex = 1;
                exportFileDialog.AddExtension = true;
                exportFileDialog.OverwritePrompt = true;
                exportFileDialog.RestoreDirectory = true;
                if (exportFileDialog.ShowDialog(this) == DialogResult.OK)
                {
					PKTestList oPKTestList = new PKTestList();
					foreach (ListViewItem oItem in this.listViewTests.Items)
					{
						if (oItem.Checked)
						{
							oPKTestList.Add(oAppObject.PKTestDataAccess.GetPKTest(((PKTest)oItem.Tag).PKTestID));
						}
					}
					//START: Nomenclature Integration
					foreach (PKTest oTest in oPKTestList)
					{

						NomenclaturePKTestResultData oNTRD = oAppObject.PKTestDataAccess.GetNomenclatureTestResultData(oTest.PKTestID);
						if (oNTRD != null)
						{
							oTest.NomenclaturePKTestData = oNTRD;
						}
					}
					//END: Nomenclature Integration

					byte[] byteArray = Zip.ZipData(oPKTestList.GetSerialization(), cPassword);

					this.SaveFile(exportFileDialog.FileName, byteArray);
				}
            }
		}

		/// <summary>
		/// Opens the coverage map for this group alone.
		/// </summary>
		private void btnCoverageMap_Click(object sender, EventArgs e)
		{
			try
			{
				this.Cursor = Cursors.WaitCursor;
				PKTestGroupList oGroups = new PKTestGroupList();
				oGroups.Add(this.m_oGroup);
				using (FormCoverageMap oForm = new FormCoverageMap(oAppObject, oGroups, m_bEnableBrandFiltering))
				{
					oForm.Icon = this.Icon;
					// The cursor is reset before the modal dialog opens so the wait cursor does
					// not stay up while it is shown.
					this.Cursor = System.Windows.Forms.Cursors.Default;
					oForm.ShowDialog();
				}
			}
			catch (Exception ex)
			{
				// Any failure, including one thrown inside the coverage map dialog, is shown with
				// its message and stack trace, and the cursor is reset.
				ZALDETIABox.Show(PKTestingResources.Strings.CoverageMapError + Environment.NewLine + ex.Message + Environment.NewLine + ex.StackTrace, PKTestingResources.Strings.CoverageMap,
					MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);

				this.Cursor = System.Windows.Forms.Cursors.Default;
			}

		}
		#endregion Toolstrip events
		
		#region Constructors + Destructors
		/// <summary>
		/// Stores the group context, sets up help, sort state and column types, and enables toolbar
		/// items by user rights and configuration; the list is filled later, on Load.
		/// </summary>
		public FormPKTests(Icon icon, clsApplicationObject AppObject, CommonLibrary.PKTestGroup group, BusinessSegment busSeg, string marketSegID, bool EnableBrandFiltering, AProgrammingPoints programmingPoints)
		{
			InitializeComponent();
			// Instantiating the HelpProvider class
			hpHelpProvider = new HelpProvider();
			// Assigning the HelpProvider to this form
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
			Icon = icon;
			eType = group.ConfiguratorType;
			m_oGroup = group;
			oAppObject = AppObject;
			iGroupID = group.PKTestGroupID;
			m_oBusinessSeg = busSeg;
			m_sMarketSegID = marketSegID;
			this.m_gClientID = oAppObject.PKTestDataAccess.GetClientIDFromPKGroup(iGroupID);
			m_bEnableBrandFiltering = EnableBrandFiltering;
			m_iColumn = 0;
			m_eSortOrder = SortOrder.Ascending;
			this.m_oConfiguratorClass = group.ConfiguratorClass;
			this.m_oProgrammingPoints = programmingPoints;

			// One entry per list column, in LoadData's order: ID int, name string, price float,
			// version int, brand int, EDI string.
			m_oTypes = new Type[6];
			m_oTypes[0] = typeof(int);
			m_oTypes[1] = typeof(string);
			m_oTypes[2] = typeof(float);
			m_oTypes[3] = typeof(int);
			m_oTypes[4] = typeof(int);
			this.m_oTypes[5] = typeof(string);

			this.listViewTests.ColumnClick += new ColumnClickEventHandler(listView1_ColumnClick);

			// Add, delete and edit need the CreatePKTests right; copy, move and import are not
			// gated here.
			if (AppObject.User.ValidateSecurity("CreatePKTests"))
			{
				tsbAdd.Enabled = true;
				this.tsbDelete.Enabled = true;
				this.tsbEdit.Enabled = true;
			}
			else
			{
				tsbAdd.Enabled = false;
				this.tsbDelete.Enabled = false;
				this.tsbEdit.Enabled = false;
			}

			if (AppObject.User.ValidateSecurity("RunPKTests"))
			{
				this.butRunTest.Enabled = true;
			}
			else
			{
				this.butRunTest.Enabled = false;
			}

			if (oAppObject.RunningFromTestHarness)
			{
				//it is not possible to view all tests if we are running 
				//from the resultviewer without some major recoding.
				this.tsbUpdatePK.Enabled = false;
			}

            //PKI EDI Importing
            this.tsbImportEDI.Enabled = AppObject.AppConfig.EnableEDIPKTestingImporting;

			// The coverage map is shown only when the test harness exists, and it is usable only
			// for groups whose configurator class is Undefined and type is NoConfigurator.
			if (CommonFunctions.TestHarnessExists())
			{
				this.btnCoverageMap.Visible = true;
				if (group.ConfiguratorClass != ConfiguratorClasses.Undefined || group.ConfiguratorType != ConfiguratorTypes.NoConfigurator)
				{
					this.btnCoverageMap.Enabled = false;
					this.btnCoverageMap.ToolTipText = PKTestingResources.Strings.TestCaseConfiguratorTypeDoesNotMatch;
				}
			}
			else
			{
				this.btnCoverageMap.Visible = false;
			}
		}
		#endregion Constructors + Destructors

		#region Privates

		#region LoadData
		/// <summary>
		/// Rebuilds every row from the database for this group, skipping tests outside the user's
		/// brands when filtering is on.
		/// </summary>
		private void LoadData()
		{
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

			this.listViewTests.BeginUpdate();
			// The sorter is removed before refilling, so the rows come back unsorted; the stored
			// column and order stay, so the next click on the same header flips direction.
			this.listViewTests.ListViewItemSorter = null;
			this.listViewTests.Items.Clear();

			PKTestList oTests = oAppObject.PKTestDataAccess.GetAllPKTestsLimitedInfo(iGroupID, false);

			foreach (CommonLibrary.PKTest oTest in oTests)
			{
				if (!m_bEnableBrandFiltering ||
					(m_bEnableBrandFiltering && oAppObject.User.BrandIDs.Contains(oTest.BrandID)))
				{
					ListViewItem oItem = new ListViewItem();
					oItem.Text = oTest.PKTestID.ToString();
					oItem.SubItems.Add(oTest.Name);

					// Manufacturer users see the manufacturer price, others the customer price, in
					// the same column.
					if (oAppObject.User.Manufacturer)
					{
						oItem.SubItems.Add(oTest.Price.ToString());
					}
					else
					{
						oItem.SubItems.Add(oTest.PriceCustomer.ToString());
					}
					oItem.SubItems.Add(oTest.PKVersion.ToString());
					oItem.SubItems.Add(oTest.BrandID.ToString());
					oItem.SubItems.Add(oTest.EDIImported.ToString());

					// The Tag keeps the limited-info test; handlers needing every field fetch it
					// again by PKTestID.
					oItem.Tag = oTest;
					this.listViewTests.Items.Add(oItem);
				}
			}

			this.listViewTests.EndUpdate();
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

		}

		#endregion

		/// <summary>
		/// Example: with column 0 sorted, clicking column 2 sorts it ascending, clicking it again
		/// sorts descending, and a third click goes back to ascending.
		/// </summary>
		private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
		{
			Type columnType;
			if (this.m_oTypes.Length > e.Column)
			{
				columnType = this.m_oTypes[e.Column];
			}
			else
			{
				columnType = typeof(System.String);
			}
			if (e.Column != m_iColumn)
			{
				m_iColumn = e.Column;
				this.m_eSortOrder = SortOrder.Ascending;
			}
			else if (this.m_eSortOrder == SortOrder.Ascending)
			{
				this.m_eSortOrder = SortOrder.Descending;
			}
			else
			{
				this.m_eSortOrder = SortOrder.Ascending;
			}

			// Setting a new comparer makes the list view sort at once.
			this.listViewTests.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, columnType);
		}

		#endregion

		#region Events
		private void FormPKTests_Load(object sender, System.EventArgs e)
		{
			LoadData();
		}

		/// <summary>
		/// Runs the checked tests by passing their IDs with the group context; nothing happens when
		/// no row is checked.
		/// </summary>
		private void butRunTest_Click(object sender, System.EventArgs e)
		{
			if (this.listViewTests.CheckedItems.Count > 0)
			{
				FormRunTest oForm = new FormRunTest(this.Icon, oAppObject,
					this.GetTestIDs(), this.eType, this.m_gClientID, m_oBusinessSeg, m_sMarketSegID, m_oConfiguratorClass, this.m_oProgrammingPoints);
				oForm.ShowDialog(this);
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Returns the PKTestIDs of the checked rows as boxed ints, in list order.
		/// </summary>
		private ArrayList GetTestIDs()
		{
			ArrayList oList = new ArrayList();
			foreach (ListViewItem oItem in this.listViewTests.Items)
			{
				if (oItem.Checked)
				{
					oList.Add(((CommonLibrary.PKTest)oItem.Tag).PKTestID);
				}
			}
			return oList;
		}

		#endregion

		private void butSelectAll_Click(object sender, EventArgs e)
		{
			foreach (ListViewItem oItem in this.listViewTests.Items)
			{
				oItem.Checked = true;
			}
		}

		private void butDelsectAll_Click(object sender, EventArgs e)
		{
			foreach (ListViewItem oItem in this.listViewTests.Items)
			{
				oItem.Checked = false;
			}
		}

		/// <summary>
		/// Same collection as the zip export: each checked row's test reloaded in full, with
		/// nomenclature data attached where it exists.
		/// </summary>
		private CommonLibrary.PKTestList GetTests()
		{
			CommonLibrary.PKTestList oPKTestList = new CommonLibrary.PKTestList();
			foreach (ListViewItem oItem in this.listViewTests.Items)
			{
				if (oItem.Checked)
				{
					int iTestID = ((CommonLibrary.PKTest)oItem.Tag).PKTestID;
					oPKTestList.Add(oAppObject.PKTestDataAccess.GetPKTest(iTestID));
				}
			}

			//START: Nomenclature Integration
			foreach (PKTest oTest in oPKTestList)
			{
				NomenclaturePKTestResultData oNTRD = oAppObject.PKTestDataAccess.GetNomenclatureTestResultData(oTest.PKTestID);
				if (oNTRD != null)
				{
					oTest.NomenclaturePKTestData = oNTRD;
				}
			}
			//END: Nomenclature Integration

			return oPKTestList;
		}

		/// <summary>
		/// Returns the Tag test of every row, checked or not, so only tests that passed the brand
		/// filter and only their limited info.
		/// </summary>
		private CommonLibrary.PKTestList GetAllCurrentTests()
		{
			CommonLibrary.PKTestList oPKTestList = new CommonLibrary.PKTestList();
			foreach (ListViewItem oItem in this.listViewTests.Items)
			{
				oPKTestList.Add((CommonLibrary.PKTest)oItem.Tag);
			}
			return oPKTestList;
		}

		/// <summary>
		/// OpenOrCreate keeps an existing file, so the length is set to zero first to stop a
		/// shorter write leaving old bytes at the end; the result is always true.
		/// </summary>
		private Boolean SaveFile(String FileAndPath, Byte[] Data)
		{
			System.IO.FileStream fStream = new System.IO.FileStream(FileAndPath, System.IO.FileMode.OpenOrCreate);
			fStream.SetLength(0);
			System.IO.BinaryWriter bWriter = new System.IO.BinaryWriter(fStream);
			bWriter.Write(Data);
			bWriter.Close();
			fStream.Close();
			return true;
		}

		/// <summary>
		/// Sizes the buffer to the file's length and reads it in one call.
		/// </summary>
		private Byte[] GetFile(String FileAndPath)
		{
			Byte[] Data = null;
			System.IO.FileStream fStream = new System.IO.FileStream(FileAndPath, System.IO.FileMode.Open);
			System.IO.BinaryReader bReader = new System.IO.BinaryReader(fStream);
			Data = new Byte[fStream.Length];
			bReader.Read(Data, 0, Convert.ToInt32(fStream.Length));
			bReader.Close();
			fStream.Close();
			return Data;
		}

		/// <summary>
		/// Only call-size groups warn; No is the default button, and any answer but Yes returns
		/// true so the caller aborts.
		/// </summary>
		private bool CancelEditDueToWarning()
		{
			if (m_oGroup.PKTestGroupType == PKTestGroupTypes.CallSize && System.Windows.Forms.DialogResult.Yes != MessageBox.Show(this, PKTestingResources.Strings.WarnEditTestCaseInCallSizeGroup, this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2))
			{
				return true;
			}
			return false;
		}

		#region Dispose
		/// <summary>
		/// Disposes the designer's component container along with the form.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose (disposing);
		}
		#endregion

		#region Windows Designer Generated Code
		
		/// <summary>
		/// Designer layout and event wiring; the zip import item is wired to
		/// tsbImportSaveTests_Click, and the column order here matches the sub-items added in
		/// LoadData.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPKTests));
			this.butRunTest = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.panel4 = new System.Windows.Forms.Panel();
			this.listViewTests = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.colBrand = new System.Windows.Forms.ColumnHeader();
			this.colEDI = new System.Windows.Forms.ColumnHeader();
			this.toolStrip1 = new System.Windows.Forms.ToolStrip();
			this.tsbAdd = new System.Windows.Forms.ToolStripButton();
			this.tsbEdit = new System.Windows.Forms.ToolStripButton();
			this.tsbDelete = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.tsbCopy = new System.Windows.Forms.ToolStripButton();
			this.tsbMove = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
			this.tsbImport = new System.Windows.Forms.ToolStripSplitButton();
			this.tsbImportEDI = new System.Windows.Forms.ToolStripMenuItem();
			this.tsbImportZip = new System.Windows.Forms.ToolStripMenuItem();
			this.tsbExport = new System.Windows.Forms.ToolStripSplitButton();
			this.tsbExportText = new System.Windows.Forms.ToolStripMenuItem();
			this.tsbExportZip = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
			this.tsbUpdatePK = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
			this.btnCoverageMap = new System.Windows.Forms.ToolStripButton();
			this.panel3 = new System.Windows.Forms.Panel();
			this.butDelsectAll = new System.Windows.Forms.Button();
			this.butSelectAll = new System.Windows.Forms.Button();
			this.panel2.SuspendLayout();
			this.panel4.SuspendLayout();
			this.toolStrip1.SuspendLayout();
			this.panel3.SuspendLayout();
			this.SuspendLayout();
			// 
			// butRunTest
			// 
			resources.ApplyResources(this.butRunTest, "butRunTest");
			this.butRunTest.Name = "butRunTest";
			this.butRunTest.Click += new System.EventHandler(this.butRunTest_Click);
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.panel4);
			this.panel2.Controls.Add(this.toolStrip1);
			this.panel2.Controls.Add(this.panel3);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// panel4
			// 
			this.panel4.Controls.Add(this.listViewTests);
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Name = "panel4";
			// 
			// listViewTests
			// 
			this.listViewTests.CheckBoxes = true;
			this.listViewTests.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.colBrand,
            this.colEDI});
			resources.ApplyResources(this.listViewTests, "listViewTests");
			this.listViewTests.FullRowSelect = true;
			this.listViewTests.Name = "listViewTests";
			this.listViewTests.UseCompatibleStateImageBehavior = false;
			this.listViewTests.View = System.Windows.Forms.View.Details;
			// 
			// columnHeader1
			// 
			resources.ApplyResources(this.columnHeader1, "columnHeader1");
			// 
			// columnHeader2
			// 
			resources.ApplyResources(this.columnHeader2, "columnHeader2");
			// 
			// columnHeader3
			// 
			resources.ApplyResources(this.columnHeader3, "columnHeader3");
			// 
			// columnHeader4
			// 
			resources.ApplyResources(this.columnHeader4, "columnHeader4");
			// 
			// colBrand
			// 
			resources.ApplyResources(this.colBrand, "colBrand");
			// 
			// colEDI
			// 
			resources.ApplyResources(this.colEDI, "colEDI");
			// 
			// toolStrip1
			// 
			this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbAdd,
            this.tsbEdit,
            this.tsbDelete,
            this.toolStripSeparator1,
            this.tsbCopy,
            this.tsbMove,
            this.toolStripSeparator2,
            this.tsbImport,
            this.tsbExport,
            this.toolStripSeparator3,
            this.tsbUpdatePK,
            this.toolStripSeparator4,
            this.btnCoverageMap});
			resources.ApplyResources(this.toolStrip1, "toolStrip1");
			this.toolStrip1.Name = "toolStrip1";
			// 
			// tsbAdd
			// 
			resources.ApplyResources(this.tsbAdd, "tsbAdd");
			this.tsbAdd.Name = "tsbAdd";
			this.tsbAdd.Click += new System.EventHandler(this.tsbAdd_Click);
			// 
			// tsbEdit
			// 
			resources.ApplyResources(this.tsbEdit, "tsbEdit");
			this.tsbEdit.Name = "tsbEdit";
			this.tsbEdit.Click += new System.EventHandler(this.tsbEdit_Click);
			// 
			// tsbDelete
			// 
			resources.ApplyResources(this.tsbDelete, "tsbDelete");
			this.tsbDelete.Name = "tsbDelete";
			this.tsbDelete.Click += new System.EventHandler(this.tsbDelete_Click);
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
			// 
			// tsbCopy
			// 
			resources.ApplyResources(this.tsbCopy, "tsbCopy");
			this.tsbCopy.Name = "tsbCopy";
			this.tsbCopy.Click += new System.EventHandler(this.tsbCopy_Click);
			// 
			// tsbMove
			// 
			resources.ApplyResources(this.tsbMove, "tsbMove");
			this.tsbMove.Name = "tsbMove";
			this.tsbMove.Click += new System.EventHandler(this.tsbMove_Click);
			// 
			// toolStripSeparator2
			// 
			this.toolStripSeparator2.Name = "toolStripSeparator2";
			resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
			// 
			// tsbImport
			// 
			this.tsbImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.tsbImport.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbImportEDI,
            this.tsbImportZip});
			resources.ApplyResources(this.tsbImport, "tsbImport");
			this.tsbImport.Name = "tsbImport";
			// 
			// tsbImportEDI
			// 
			this.tsbImportEDI.Name = "tsbImportEDI";
			resources.ApplyResources(this.tsbImportEDI, "tsbImportEDI");
			this.tsbImportEDI.Click += new System.EventHandler(this.tsbImportEDI_Click);
			// 
			// tsbImportZip
			// 
			this.tsbImportZip.Name = "tsbImportZip";
			resources.ApplyResources(this.tsbImportZip, "tsbImportZip");
			this.tsbImportZip.Click += new System.EventHandler(this.tsbImportSaveTests_Click);
			// 
			// tsbExport
			// 
			this.tsbExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.tsbExport.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbExportText,
            this.tsbExportZip});
			resources.ApplyResources(this.tsbExport, "tsbExport");
			this.tsbExport.Name = "tsbExport";
			// 
			// tsbExportText
			// 
			this.tsbExportText.Name = "tsbExportText";
			resources.ApplyResources(this.tsbExportText, "tsbExportText");
			this.tsbExportText.Click += new System.EventHandler(this.tsbExportText_Click);
			// 
			// tsbExportZip
			// 
			this.tsbExportZip.Name = "tsbExportZip";
			resources.ApplyResources(this.tsbExportZip, "tsbExportZip");
			this.tsbExportZip.Click += new System.EventHandler(this.tsbExportZip_Click);
			// 
			// toolStripSeparator3
			// 
			this.toolStripSeparator3.Name = "toolStripSeparator3";
			resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
			// 
			// tsbUpdatePK
			// 
			this.tsbUpdatePK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.tsbUpdatePK, "tsbUpdatePK");
			this.tsbUpdatePK.Name = "tsbUpdatePK";
			this.tsbUpdatePK.Click += new System.EventHandler(this.tsbUpdatePK_Click);
			// 
			// toolStripSeparator4
			// 
			this.toolStripSeparator4.Name = "toolStripSeparator4";
			resources.ApplyResources(this.toolStripSeparator4, "toolStripSeparator4");
			// 
			// btnCoverageMap
			// 
			this.btnCoverageMap.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.btnCoverageMap, "btnCoverageMap");
			this.btnCoverageMap.Name = "btnCoverageMap";
			this.btnCoverageMap.Click += new System.EventHandler(this.btnCoverageMap_Click);
			// 
			// panel3
			// 
			this.panel3.Controls.Add(this.butDelsectAll);
			this.panel3.Controls.Add(this.butSelectAll);
			this.panel3.Controls.Add(this.butRunTest);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			// 
			// butDelsectAll
			// 
			resources.ApplyResources(this.butDelsectAll, "butDelsectAll");
			this.butDelsectAll.Name = "butDelsectAll";
			this.butDelsectAll.Click += new System.EventHandler(this.butDelsectAll_Click);
			// 
			// butSelectAll
			// 
			resources.ApplyResources(this.butSelectAll, "butSelectAll");
			this.butSelectAll.Name = "butSelectAll";
			this.butSelectAll.Click += new System.EventHandler(this.butSelectAll_Click);
			// 
			// FormPKTests
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel2);
			this.Name = "FormPKTests";
			this.Load += new System.EventHandler(this.FormPKTests_Load);
			this.panel2.ResumeLayout(false);
			this.panel2.PerformLayout();
			this.panel4.ResumeLayout(false);
			this.toolStrip1.ResumeLayout(false);
			this.toolStrip1.PerformLayout();
			this.panel3.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

    }
}
