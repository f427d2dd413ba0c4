/*
 * Collects the options for a PK test run from the user, checks them, and starts the run in a
 * progress dialog. The constructor and the Load handler set the controls from the user's rights
 * and the app settings, and fill the client, segment, date, context, rule and grouping lists. On
 * OK, VerifyOptions guards RunTests, which builds the test list and a PkTestingClass from the
 * control values and may save a session record. It then opens UnitTestProcess modally while a
 * background thread drives it through RunThread.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using ZALDETIA.GeneralUI;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.PKTesting.PKTestingResources;

namespace ZALDETIA.PKTesting
{
	public partial class FormRunTest : Form
	{
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Testing.htm";
		/// <summary>
		/// With a zero gap, the target-percentage high and low bounds may be equal; the
		/// ValueChanged handlers only keep low from passing high.
		/// </summary>
		private const decimal MIN_RANGE_DIFF = 0.00m;

		private BusinessSegment m_oSelBusSeg;
		private string m_sSelMarketSegID;
		private ConfiguratorTypes m_eType;
		private clsApplicationObject m_oAppObject;
		/// <summary>
		/// Holds boxed integer test IDs; GetTestData casts each one to int, so any other element
		/// type throws when the run starts.
		/// </summary>
		private ArrayList m_alTestIDs;
		private Guid m_gDefaultClientID;
		private ConfiguratorClasses m_oConfiguratorClass;
		/// <summary>
		/// Replaced on every RunTests call and left null when results are not saved, so
		/// UnitTestProcess then gets no session.
		/// </summary>
		private PKTestRunSessionInformation m_oSessionInformation;
		/// <summary>
		/// Fixed once in the constructor and read again in the Load handler to decide whether
		/// groupings are loaded.
		/// </summary>
		private bool m_bClientGroupingsAllowed;
		private AProgrammingPoints m_oProgrammingPoints;

		public FormRunTest(Icon icon, clsApplicationObject AppObject, ArrayList TestIDs, ConfiguratorTypes type, Guid defaultClientID, BusinessSegment businessSegment, string marketSegID, ConfiguratorClasses ConfiguratorClass, AProgrammingPoints programmingPoints)
		{
			InitializeComponent();
			hpHelpProvider = new HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			m_oSelBusSeg = businessSegment;
			m_sSelMarketSegID = marketSegID;

			Icon = icon;
			m_oAppObject = AppObject;
			m_alTestIDs = TestIDs;
			m_gDefaultClientID = defaultClientID;
			m_eType = type;
			m_oProgrammingPoints = programmingPoints;

			// Non-manufacturers cannot run BOM or drawing tests, so both boxes are cleared as well
			// as disabled, and GetTestClass then reports them off.
			if (!AppObject.User.Manufacturer)
			{
				chkRunBOM.Enabled = false;
				chkRunDrawing.Enabled = false;
				chkRunBOM.Checked = false;
				chkRunDrawing.Checked = false;
			}

			// When PO functionality is off, the markup and second-date controls are hidden.
			// cboClients_SelectedIndexChanged checks cboMarkupDate.Visible, so markup dates are
			// then never loaded.
			if (!AppObject.AppConfig.EnablePOFunctionality)
			{
				lblMarkupDate.Visible = false;
				lblMarkupDate2.Visible = false;
				lblPriceDate2.Visible = false;
				cboMarkupDate.Visible = false;
				cboMarkupDate2.Visible = false;
				dtpPriceDate2.Visible = false;
				HideCustomPanel();
			}
			else
				chkTotalPriceOnly.Visible = false;

			// Only one of the two percentage modes is shown, so the percentage radio buttons never
			// both appear.
			if (AppObject.AppConfig.PKTestUsePctRange)
			{
				rbtnPercentage.Visible = false;
				gbxPercentage.Visible = false;
				rbtnTgtPercentage.Visible = true;
				gbxTargetPercentage.Visible = true;
			}
			else
			{
				rbtnPercentage.Visible = true;
				gbxPercentage.Visible = true;
				rbtnTgtPercentage.Visible = false;
				gbxTargetPercentage.Visible = false;
			}

			nudTgtPctModHi.Value += 0.00m;
			nudTgtPctPriceHi.Value += 0.00m;

			if (!m_oAppObject.User.Manufacturer && m_oAppObject.AppConfig.DisableExternalCompareTwoPKTesting)
			{
				chkPKVersions.Enabled = false;
				btnSelectPK2.Enabled = false;
			}

			m_oConfiguratorClass = ConfiguratorClass;
			if (m_oConfiguratorClass == ZALDETIA.CommonLibrary.ConfiguratorClasses.Catalog)
			{
				chkRunDrawing.Checked = false;
				chkRunDrawing.Enabled = false;
			}

			chklstConformanceRules.CheckedListBox.MultiColumn = false;
			// Hiding the rules box also shrinks the form by its height, so the controls below do
			// not leave a gap.
			if (!m_oAppObject.AppConfig.EnablePKConformanceTesting
			    || !m_oAppObject.User.Manufacturer)
			{
				gbxConformanceRules.Visible = false;
				this.Height -= gbxConformanceRules.Height;
			}

			// enable by default, so manufacturer always prompted
			chkUseGroups.Enabled = true;

			// disable controls until clientgrouping is checked
			lblGroup.Enabled = false;
			cboGroup.Enabled = false;

			// only manufacturer at the moment is allowed access to client groupings in pktest
			m_bClientGroupingsAllowed = m_oAppObject.User.Manufacturer // make sure we are a manufacturer
				&& m_oAppObject.User.ValidateSecurity("ShowClientGroupingsForPKTest")  // make sure they don't want this turned off
				&& !m_oAppObject.RunningFromTestHarness; // pktest testharness does not support client groupings, and will break due to lack of PKTestSessionInformation

			// A hidden chkUseGroups stays unchecked, so the grouping branches in VerifyOptions,
			// GetTestClass and RunTests stay inactive.
			chkUseGroups.Visible = m_bClientGroupingsAllowed;
			lblGroup.Visible = m_bClientGroupingsAllowed;
			cboGroup.Visible = m_bClientGroupingsAllowed;

			// set the client label
			lblClient.Text = m_oAppObject.AppConfig.SystemNameClientSingular.Capitalize();

			// add user-selectable context to PKTest
			FillConfiguratorContext();
		}

		/// <summary>
		/// Shrinks the group box, the control panel and the form by the hidden panel's height. For
		/// example, a 60-pixel panel takes 60 pixels off each, which keeps the rest of the layout
		/// in place.
		/// </summary>
		private void HideCustomPanel()
		{
			pnlCustomCboBoxes.Hide();
			var hgtDiff = pnlCustomCboBoxes.Height;
			gbxConfiguratorFields.Height -= hgtDiff;
			pnlControls.Height -= hgtDiff;
			this.Height -= hgtDiff;
		}

		/// <summary>
		/// Refills both markup-date lists from the selected client's effective dates and selects
		/// the first entry in each. Any exception is ignored, so the lists may stay empty or as
		/// they were.
		/// </summary>
		private void LoadMarkupEffectiveDates()
		{
			var clintMkupEffdts = new List<DateTime>();
			try
			{
				// The selected client is cast to NameGUID; with no selection this throws and is
				// caught below.
				clintMkupEffdts = m_oAppObject.LocalDataAccess.GetMarkupEffectiveDates(((NameGUID)cboClients.SelectedItem).ID);
				cboMarkupDate.BeginUpdate();
				cboMarkupDate2.BeginUpdate();

				cboMarkupDate.Items.Clear();
				cboMarkupDate2.Items.Clear();

				cboMarkupDate.Text = "";
				cboMarkupDate2.Text = "";

				foreach (var item in clintMkupEffdts)
				{
					cboMarkupDate.Items.Add(item);
					cboMarkupDate2.Items.Add(item);
				}

				if (cboMarkupDate.Items.Count > 0)
					cboMarkupDate.SelectedIndex = 0;

				if (cboMarkupDate2.Items.Count > 0)
					cboMarkupDate2.SelectedIndex = 0;

				cboMarkupDate.EndUpdate();
				cboMarkupDate2.EndUpdate();
			}
			catch {}
		}

		/// <summary>
		/// Unchecking clears the second version text, so VerifyOptions and GetTestClass do not use
		/// a stale second version.
		/// </summary>
		private void chkPKVersions_CheckedChanged(object sender, EventArgs e)
		{
			if (chkPKVersions.Checked)
			{
				btnSelectPK2.Enabled = true;
				cboMarkupDate2.Enabled = true;
				dtpPriceDate2.Enabled = true;
			}
			else
			{
				btnSelectPK2.Enabled = false;
				txtPKVersion2.Text = "";
				cboMarkupDate2.Enabled = false;
				dtpPriceDate2.Enabled = false;
			}
		}

		private void FormRunTest_Load(object sender, EventArgs e)
		{
			// Starts the first version box at the newest version of this configurator. The same
			// pkinfo is used below to find which brands are available.
			var pkinfo = m_oAppObject.LocalDataAccess.GetNewestVersion(m_oAppObject.LocalDataAccess.GetConfiguratorID(m_eType), true, false);

			txtPKVersion.Text = pkinfo.PKVersion.ToString();

			// Under the test harness the versions cannot be changed, so the run always uses the
			// newest version.
			if (m_oAppObject.RunningFromTestHarness)
			{
				btnSelectPK1.Enabled = false;
				btnSelectPK2.Enabled = false;
				chkPKVersions.Enabled = false;
			}

			// Clients are loaded first, and selecting one raises cboClients_SelectedIndexChanged,
			// which can fill the markup dates.
			LoadClients();
			LoadBusinessSegments ();
			LoadMarketSegments();

			dtpPriceDate.Value = DateTime.Today;
			dtpPriceDate2.Value = DateTime.Today;

			// Starting in dollar mode means GetTestClass reads the dollar boxes until the user
			// picks a percentage option.
			rbtnDollar.Checked = true;

			buttonClientSearch.Enabled = cboClients.Enabled && m_oAppObject.RemoteDataAccessSQL != null;

			if (m_oAppObject.AppConfig.EnablePKConformanceTesting && m_oAppObject.User.Manufacturer)
			{
				LoadConformanceRules();
			}

			if (m_bClientGroupingsAllowed)
			{
				LoadClientGroupings();
				// The count includes the blank entry that LoadClientGroupings inserts whenever any
				// grouping was fetched.
				chkUseGroups.Enabled = cboGroup.Items.Count > 0;
			}

			// don't allow nomenclature comparisons when no available brand defines nomenclature
			var bNomenclatureExistsForBrand = false;

			var availableBrands = CommonFunctions.GetAvailableBrands(this, m_oAppObject, m_gDefaultClientID, pkinfo);
			foreach (var availableBrand in availableBrands)
			{
				if (availableBrand.DefinesNomenclature)
				{
					bNomenclatureExistsForBrand = true;
					break;
				}
			}

			if (!bNomenclatureExistsForBrand)
			{
				gbProductSearch.Enabled = false;
				gbProductSearch.Visible = false;
				// Removing the product search box also removes its height from the form, as
				// HideCustomPanel does for its panel.
				Size = new Size(Width, Height - gbProductSearch.Height);
			}
			else
			{
				lblPriceDate.Text = "Effective Date";
				// The label moves 20 pixels left and grows 20 pixels wider, so its right edge
				// stays put. For example, X 100 and width 80 become X 80 and width 100, and the
				// right edge stays at 180.
				lblPriceDate.Location = new System.Drawing.Point(lblPriceDate.Location.X - 20, lblPriceDate.Location.Y);
				lblPriceDate.Size = new Size(lblPriceDate.Width + 20, lblPriceDate.Height);
			}
		}

		/// <summary>
		/// Fills the configurator context box
		/// </summary>
		private void FillConfiguratorContext()
		{
			cboContext.Items.Clear();

			// Keys are display names and values are enum integers, with -1 meaning no override.
			// Dictionary.Add throws if two localized names are the same.
			var dict = new Dictionary<string, int>();
			dict.Add("Context defined by test case", -1);
			foreach (int o in Enum.GetValues(typeof(WebConfiguratorContext)))
			{
				if (o == (int) WebConfiguratorContext.Test) continue; // the test context is not offered
				dict.Add(EnumUIStaticLibrary.GetLocalizedName((WebConfiguratorContext) o, CommonLibraryResources.Strings.ResourceManager), o);
			}

			cboContext.DataSource = new BindingSource(dict, null);
			cboContext.DisplayMember = "Key";
			cboContext.ValueMember = "Value";
			// Selects the -1 entry, which RunTests turns into a null context.
			cboContext.SelectedValue = -1;
		}

		/// <summary>
		/// Opens the version chooser for this configurator and writes the chosen version number
		/// into the first version box. Cancelling leaves the box unchanged.
		/// </summary>
		private void btnSelectPK1_Click(object sender, EventArgs e)
		{
			var childVersion = new ConfiguratorStruct { ConfiguratorID = m_oAppObject.LocalDataAccess.GetConfiguratorID(m_eType)};

			var dlg = new ChooseConfiguratorVersion(Icon, childVersion, m_oAppObject, false);

			if (dlg.ShowDialog(this) == DialogResult.OK)
				txtPKVersion.Text = dlg.Configurator.PKVersion.ToString();
		}

		private void btnSelectPK2_Click(object sender, EventArgs e)
		{
			var childVersion = new ConfiguratorStruct { ConfiguratorID = m_oAppObject.LocalDataAccess.GetConfiguratorID(m_eType)};

			var dlg = new ChooseConfiguratorVersion(Icon, childVersion, m_oAppObject, false);
				
			if (dlg.ShowDialog(this) == DialogResult.OK)
				txtPKVersion2.Text = dlg.Configurator.PKVersion.ToString();
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			if (VerifyOptions())
			{
				RunTests();
			}
		}

		/// <summary>
		/// Checks the options in order and stops at the first failure. It shows a message, moves
		/// focus to the control at fault and returns false. Grouping checks run first, then the
		/// test choice, then the version boxes.
		/// </summary>
		private bool VerifyOptions()
		{
			// client grouping checks
			if (chkUseGroups.Checked)
			{
				// Index 0 is the blank grouping that LoadClientGroupings selects to mean no
				// grouping chosen.
				if (cboGroup.SelectedItem == null || cboGroup.SelectedIndex == 0)
				{
					ZALDETIABox.Show(string.Format(Strings.NoClientGroupingOption, m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()), this.Text);
					cboGroup.Focus();
					return false;
				}
				var clientGrouping = (ClientGroupingForAdmin)cboGroup.SelectedItem;
				if (clientGrouping.ClientIDs == null || clientGrouping.ClientIDs.Count == 0)
				{
					ZALDETIABox.Show(string.Format(Strings.GroupingHasNoClients, 
						m_oAppObject.AppConfig.SystemNameClientSingular.ToLower(),
						m_oAppObject.AppConfig.SystemNameClientPlural.ToLower()), this.Text);
					cboGroup.Focus();
					return false;
				}

				// make sure client group's client count x test cases does not exceed max allowed
				var totalClientTests = m_alTestIDs.Count * clientGrouping.ClientIDs.Count;
				if (totalClientTests > m_oAppObject.AppConfig.MaximumTestCasesAllowed)
				{
					// A fixed seconds figure, formatted with the "n" format into the warning text.
					var totSecs = 8f;

					ZALDETIABox.Show(string.Format(Strings.GroupingHasTooManyTestCases, 
						m_oAppObject.AppConfig.SystemNameClientSingular.ToLower(),
						totalClientTests.ToString("N0"),
						totSecs.ToString("n")
						), this.Text);
					cboGroup.Focus();
					return false;
				}
			}

			if ((!chkPKVersions.Checked) && (!chkTestCases.Checked))
			{
				ZALDETIABox.Show(Strings.SelectAtLeastOneTest, this.Text);
				chkTestCases.Focus();
				return false;
			}

			if (txtPKVersion.Text == "")
			{
				ZALDETIABox.Show(Strings.APKversionMustBeSelected, this.Text);
				btnSelectPK1.Focus();
				return false;
			}

			if (chkPKVersions.Checked && txtPKVersion2.Text == "")
			{
				ZALDETIABox.Show(Strings.A2ndPKversionMustBeSelected, this.Text);
				btnSelectPK2.Focus();
				return false;
			}

			return true;
		}

		/// <summary>
		/// Copies the current control state into a new PkTestingClass; nothing is cached between
		/// runs.
		/// </summary>
		private PkTestingClass GetTestClass()
		{
			var oTestClass = new PkTestingClass();
			oTestClass.ComparePKVersions = chkPKVersions.Checked;
			oTestClass.CompareSavedData = chkTestCases.Checked;

			// Whenever the percentage radio is not checked, the dollar boxes fill these fields,
			// and that includes target-percentage mode.
			if (rbtnPercentage.Checked)
			{
				oTestClass.PricingToleranceTotalPrice = Convert.ToDouble(nudPriceTolerancePercent.Value);
				oTestClass.PricingTolerancePriceMod = Convert.ToDouble(nudModTolerancePercent.Value);
			}
			else
			{
				oTestClass.PricingToleranceTotalPrice = Convert.ToDouble(nudPriceToleranceDollars.Value);
				oTestClass.PricingTolerancePriceMod = Convert.ToDouble(nudModToleranceDollars.Value);
			}

			oTestClass.UsePercentagesRange = rbtnTgtPercentage.Checked;
			oTestClass.PricingTolTgtModHi = Convert.ToDouble(nudTgtPctModHi.Value);
			oTestClass.PricingTolTgtModLo = Convert.ToDouble(nudTgtPctModLow.Value);
			oTestClass.PricingTolTgtPriceHi = Convert.ToDouble(nudTgtPctPriceHi.Value);
			oTestClass.PricingTolTgtPriceLo = Convert.ToDouble(nudTgtPctPriceLow.Value);

			oTestClass.RunPricingTest = chkPricing.Checked;
			oTestClass.PricingTestTotalsOnly = chkTotalPriceOnly.Checked;
			oTestClass.RunDrawingTest = chkRunDrawing.Checked;
			oTestClass.RunBOMTest = chkRunBOM.Checked;
			oTestClass.UsePercentages = rbtnPercentage.Checked;
			// The version text is set only from a PKVersion value, and VerifyOptions has already
			// rejected empty text.
			oTestClass.PKVersion1 = int.Parse(txtPKVersion.Text);
			if (oTestClass.ComparePKVersions)
				oTestClass.PKVersion2 = int.Parse(txtPKVersion2.Text);

			// permit any selected items to be compared
			if (chklstConformanceRules.CheckedListBox.CheckedItems != null
				&& chklstConformanceRules.CheckedListBox.CheckedItems.Count > 0)
			{
				foreach (PKConformanceRule conformanceRule in chklstConformanceRules.CheckedListBox.CheckedItems)
				{
					oTestClass.ConformanceRules.Add(conformanceRule);
				}
			}

			oTestClass.RunNomenclatureTest = cbRunNomenclatureTest.Checked;
			oTestClass.RunTotalOptionsNomenclatureCompare = !cbExactMatches.Checked;
			oTestClass.ConfiguratorType = m_eType;
			oTestClass.ConfiguratorClass = m_oConfiguratorClass;
			var client = (NameGUID) cboClients.SelectedItem;
			var busSeg = (BusinessSegment) cboBusinessSegment.SelectedItem;
			var mkSeg = (MarketSegment) cboMarketSegs.SelectedItem;
			// A missing client becomes Guid.Empty and a missing market segment becomes an empty ID
			// before the quote is built.
			oTestClass.Quote = CommonFunctions.GetQuote(m_oAppObject, 
				client == null ? Guid.Empty : client.ID,
				busSeg,
				mkSeg == null ? "" : mkSeg.ID,
				false);
			if (chkUseGroups.Checked)
			{
				oTestClass.RunClientGroupTests = true;
				oTestClass.Group = (ClientGroupingForAdmin)cboGroup.SelectedItem;
			}

			// Both markup dates default to today when nothing is selected, as
			// GetSelectedMarkupDate does.
			oTestClass.MarkupDate = GetSelectedMarkupDate(cboMarkupDate);
			if (oTestClass.ComparePKVersions)
				oTestClass.MarkupDate2 = GetSelectedMarkupDate(cboMarkupDate2);

			oTestClass.PriceDate = dtpPriceDate.Value;
			if (oTestClass.ComparePKVersions)
				oTestClass.PriceDate2 = dtpPriceDate2.Value;

			return oTestClass;
		}

		/// <summary>
		/// Builds the tests and options, lets the programming point veto the run, and decides
		/// whether results are saved. It then opens the progress dialog, which blocks until the
		/// run's dialog closes.
		/// </summary>
		private void RunTests()
		{
			var selectedTests = GetTestData();
			var testClass = GetTestClass();

			// If BeforeRunPKTests returns false, the run stops here, before any session is saved.
			if (!m_oProgrammingPoints.BeforeRunPKTests(new BeforeRunPKTestParameters(m_oAppObject, testClass, selectedTests)))
				return;

			// Grouped runs always need saved results, even when SavePKTestData is off.
			var saveTestCaseResults = m_oAppObject.AppConfig.SavePKTestData || testClass.RunClientGroupTests;

			m_oSessionInformation = null;
			if (saveTestCaseResults)
			{
				if (m_oAppObject.User.Manufacturer)
				{
					m_oSessionInformation = new PKTestRunSessionInformation(m_oAppObject.User.UserName,
					                                                        testClass.CompareSavedData,
					                                                        testClass.PKVersion1,
					                                                        testClass.PriceDate, selectedTests.Count,
					                                                        testClass.ConformanceRules, txtSessionLabel.Text);

					if (txtSessionLabel.Text.Length > 0)
						m_oSessionInformation.SessionLabel = txtSessionLabel.Text;

					if (testClass.ComparePKVersions)
					{
						m_oSessionInformation.Compare2PKVersions = true;
						m_oSessionInformation.SecondPKVersion = testClass.PKVersion2;
					}

					// A negative ID from the save means the session could not be stored. A grouped
					// run then stops; an ungrouped run carries on without saving.
					m_oSessionInformation.ID = m_oAppObject.PKTestDataAccess.SavePKTestSessionInformation(m_oSessionInformation);
					if (m_oSessionInformation.ID < 0)
					{
						saveTestCaseResults = false;
						if (testClass.RunClientGroupTests)
						{
							ZALDETIABox.Show(string.Format(Strings.NoServerAccessForTestSessionWithGrouping, 
								m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()), this.Text);
							return;
						}
						else
							ZALDETIABox.Show(Strings.NoServerAccessForTestSessionWithGrouping, this.Text);
					}
				}
				else
				{
					// Only manufacturers can save sessions. Others get a warning and an unsaved
					// run, but a grouped run is stopped.
					saveTestCaseResults = false;
					if (testClass.RunClientGroupTests)
					{
						var client = m_oAppObject.AppConfig.SystemNameClientSingular;
						ZALDETIABox.Show(string.Format(Strings.PKTestSessionWithGroupingNeedsManufacturerAccess, 
							client.Capitalize(), client.ToLower()), this.Text);
						return;
					}
					else
						ZALDETIABox.Show(Strings.PKTestSessionNeedsManufacturerAccess, this.Text);
				}
			}

			WebConfiguratorContext? cfgContext = null;
			// The -1 entry from FillConfiguratorContext leaves the context null, so each test
			// case's own context is used.
			if ((int) cboContext.SelectedValue >= 0)
				cfgContext = (WebConfiguratorContext)(int) cboContext.SelectedValue;

			using (var uTDialog = new UnitTestProcess(Icon, selectedTests, testClass, testClass.ConfiguratorType,
			                                          m_oAppObject, testClass.MarkupDate, testClass.MarkupDate2,
			                                          testClass.PriceDate, testClass.PriceDate2,
			                                          PricingVersions.Live,
			                                          testClass.Quote, testClass.ConfiguratorClass,
			                                          m_oSessionInformation, saveTestCaseResults,
			                                          m_oProgrammingPoints, cfgContext))
			{
				// The background thread does the test work while ShowDialog runs the dialog on
				// this thread. IsBackground keeps the thread from holding the process open.
				var beginConversionThread = new System.Threading.Thread(RunThread)
				                            	{
				                            		IsBackground = true
				                            	};
				beginConversionThread.Start(uTDialog);
				uTDialog.ShowDialog();
			}
			// After the dialog is disposed, a full collection runs, then pending finalizers, then
			// another collection, so objects freed by finalizers are also reclaimed.
			GC.Collect();
			GC.WaitForPendingFinalizers();
			GC.Collect();
		}

		/// <summary>
		/// Returns the selected date, or today's date when the list has no selection.
		/// </summary>
		private DateTime GetSelectedMarkupDate(ComboBox DateTimeBox)
		{
			var returnValue = DateTime.Today;
			if (DateTimeBox.SelectedItem != null)
				returnValue = (DateTime)DateTimeBox.SelectedItem;

			return returnValue;
		}

		/// <summary>
		/// Fetches each test by ID in the order of m_alTestIDs; the list's Count is later stored in
		/// the session.
		/// </summary>
		private PKTestList GetTestData()
		{
			var oTestData = new PKTestList();

			foreach (var testID in m_alTestIDs)
			{
				oTestData.Add(m_oAppObject.PKTestDataAccess.GetPKTest((int)testID));
			}
			return oTestData;
		}

		/// <summary>
		/// Rebuilds the business segment list for the user and reselects the segment passed to the
		/// constructor by matching ID. Each selection raises
		/// cboBusinessSegment_SelectedIndexChanged.
		/// </summary>
		private void LoadBusinessSegments ()
		{
			cboBusinessSegment.BeginUpdate();
			cboBusinessSegment.Items.Clear();

			var busSegs = m_oAppObject.DataAccess.GetBusinessSegmentsForUser (m_oAppObject.User.UserID);
			foreach (var busSeg in busSegs)
			{
				cboBusinessSegment.Items.Add(busSeg);

				// set selected item
				if (m_oSelBusSeg != null
						&& busSeg.ID == m_oSelBusSeg.ID)
				{
					cboBusinessSegment.SelectedItem = busSeg;
				}
			}

			cboBusinessSegment.EndUpdate() ;
		}
		
        /// <summary>
        /// Fills a fixed list of twelve market segments. AddMarketSegment selects the one whose ID
        /// matches the constructor's value; if none matches, nothing is selected and the quote gets
        /// an empty segment ID.
        /// </summary>
        private void LoadMarketSegments()
        {
            cboMarketSegs.BeginUpdate();
            cboMarketSegs.Items.Clear();
            AddMarketSegment("S0", "S0: Single Family New 6000+ sq. ft.");
            AddMarketSegment("S1A", "S1A: Single Family New 5000-5999 sq. ft.");
            AddMarketSegment("S1B", "S1B: Single Family New 4000-4999 sq. ft.");
            AddMarketSegment("S1C", "S1C: Single Family New 3000-3999 sq. ft.");
            AddMarketSegment("S2", "S2: Single Family New 1600-2999 sq. ft.");            
            AddMarketSegment("S3", "S3: Single Family New < 1600 sq. ft.");
            AddMarketSegment("SM", "SM: Single Family Remodel");
            AddMarketSegment("SP", "SP: Single Family Replacement");            
            AddMarketSegment("MF", "MF: Multi-Family New");
            AddMarketSegment("MR", "MR: Multi-Family Remodel & Replacement");
            AddMarketSegment("N2", "N2: Non-Residential Remodel & Replacement");
            AddMarketSegment("NR", "NR: Non-Residential New");
            cboMarketSegs.EndUpdate() ;
        }

		private void AddMarketSegment(string ID, string DisplayName)
		{
			var mktSeg = new MarketSegment();
			mktSeg.ID = ID;
			mktSeg.DisplayName = DisplayName;
			cboMarketSegs.Items.Add(mktSeg);

			if (mktSeg.ID == m_sSelMarketSegID)
				cboMarketSegs.SelectedItem = mktSeg;
		}

		/// <summary>
		/// Manufacturers get a blank first entry with Guid.Empty. The constructor's default client
		/// is selected if present, otherwise the first entry is.
		/// </summary>
		private void LoadClients()
		{
			cboClients.BeginUpdate();
			cboClients.Items.Clear();

			var clients = m_oAppObject.DataAccess.GetAllClientsForUser(m_oAppObject.User.UserID, m_oAppObject.User.Manufacturer);

			if (m_oAppObject.User.Manufacturer)
			{
				var blank = new NameGUID();
				blank.ID = Guid.Empty;
				blank.Name = "";
				cboClients.Items.Add(blank);
			}

			foreach (NameGUID client in clients)
			{
				cboClients.Items.Add(client);

				if (client.ID == m_gDefaultClientID)
				{
					cboClients.SelectedItem = client;
				}
			}

			if (cboClients.Items.Count > 0)
				if (cboClients.SelectedIndex == -1)
					cboClients.SelectedIndex = 0;

			cboClients.EndUpdate();
		}

		/// <summary>
		/// Adds the rules that apply to pricing comparisons. It is only called for manufacturers
		/// with conformance testing on, which is also when the box is shown.
		/// </summary>
		private void LoadConformanceRules()
		{
			chklstConformanceRules.CheckedListBox.BeginUpdate();


			foreach (var conformanceRule in m_oAppObject.RemoteDataAccessSQL.GetPKConformanceRules(true, AvailableRuleContexts.PricingCompare))
				chklstConformanceRules.AddItem(conformanceRule);

			chklstConformanceRules.CheckedListBox.EndUpdate();
		}

		/// <summary>
		/// Runs on the background thread. It waits up to 20 times 100 ms, two seconds in all, for
		/// the dialog's UI to exist, then queues the initializer on the dialog's thread and runs
		/// the tests on this thread.
		/// </summary>
		private void RunThread(object o)
		{
			var testThread = o as UnitTestProcess;

			UnitTestProcess.NoParameterDelegate tlabelDelegate = testThread.InitializeByDelegateOnly;

			try
			{
				for (var i = 0; i < 20; i++)
				{
					if (testThread.UICreated) break;
					System.Threading.Thread.Sleep(100);
					System.Windows.Forms.Application.DoEvents();
				}
				// If the UI still is not created, or the user cancelled, the initializer is
				// skipped but the test run below still starts.
				RunDelegateOnThreadedUI(testThread, tlabelDelegate, null);

				testThread.RunConversionByDelegateOnly();
			}
			catch (System.Threading.ThreadAbortException) {}
		}

		/// <summary>
		/// Runs the delegate on the dialog's UI thread through BeginInvoke, which does not wait.
		/// Nothing runs if the UI is not created yet or the dialog was cancelled.
		/// </summary>
		private void RunDelegateOnThreadedUI(UnitTestProcess threadedDialog, Delegate inputDelegate, object[] options)
		{
			if (!threadedDialog.UICreated) return;
			if (threadedDialog.Cancel) return;
			// ok to run
			if (options != null)
				threadedDialog.BeginInvoke(inputDelegate, options);
			else
				threadedDialog.BeginInvoke(inputDelegate);
		}

		/// <summary>
		/// Saves the chosen segment under the "BUSINESSSEGMENT" key. This also happens when
		/// LoadBusinessSegments reselects the saved segment.
		/// </summary>
		private void cboBusinessSegment_SelectedIndexChanged(object sender, EventArgs e)
		{
			// save selections for future reference
			if (cboBusinessSegment.SelectedItem != null)
				CommonFunctions.UpdateUserSecurity("BUSINESSSEGMENT", ((BusinessSegment) cboBusinessSegment.SelectedItem).ID.ToString(), m_oAppObject.User);
		}

		/// <summary>
		/// Enables only the tolerance box that matches the checked radio button: dollars,
		/// percentage, or target percentage when neither of the first two is checked.
		/// </summary>
		private void radioButtonPrice_Click(object sender, EventArgs e)
		{
			if (rbtnDollar.Checked)
			{
				gbxDollars.Enabled = true;
				gbxPercentage.Enabled = false;
                gbxTargetPercentage.Enabled = false;
			}
			else if (rbtnPercentage.Checked)
			{
				gbxDollars.Enabled = false;
				gbxPercentage.Enabled = true;
				gbxTargetPercentage.Enabled = false;
			}
            else
            {
                gbxDollars.Enabled = false;
                gbxPercentage.Enabled = false;
                gbxTargetPercentage.Enabled = true;
            }
		}

        /// <summary>
        /// Keeps the price range valid by capping low at high and raising high's minimum to low.
        /// For example, with high 10 and low 4, low can go up to 10 and high down to 4.
        /// </summary>
        private void numericUpDownTgtPctPrice_ValueChanged(object sender, EventArgs e)
        {
            nudTgtPctPriceLow.Maximum = nudTgtPctPriceHi.Value - MIN_RANGE_DIFF;
            nudTgtPctPriceHi.Minimum = nudTgtPctPriceLow.Value + MIN_RANGE_DIFF;
        }

        /// <summary>
        /// Same rule as the price range, applied to the price-mod range.
        /// </summary>
        private void numericUpDownTgtPctMod_ValueChanged(object sender, EventArgs e)
        {
            nudTgtPctModLow.Maximum = nudTgtPctModHi.Value - MIN_RANGE_DIFF;
            nudTgtPctModHi.Minimum = nudTgtPctModLow.Value + MIN_RANGE_DIFF;
        }

		private void cboClients_SelectedIndexChanged(object sender, EventArgs e)
		{
			// all fn are manufacturer-specific
			if (cboMarkupDate.Visible)
				LoadMarkupEffectiveDates();
		}

		/// <summary>
		/// Searches clients remotely and selects the matching entry in cboClients by ClientID. If
		/// the client is not in the loaded list, a message is shown and the selection does not
		/// change.
		/// </summary>
		private void buttonClientSearch_Click(object sender, EventArgs e)
		{
			using (var frmClientSearch = 
				new frmSelectClient(m_oAppObject.AppConfig, Icon, m_oAppObject.RemoteDataAccessSQL,
				                    false, false, false))
			{
				frmClientSearch.ShowDialog();

				// select whatever we find here
				if (frmClientSearch.SelectedClientNameGuid != null)
				{
					var found = false;
					foreach (NameGUID client in cboClients.Items)
					{
						if (client.ID != frmClientSearch.SelectedClientNameGuid.ClientID) continue;

						found = true;
						cboClients.SelectedItem = client;
					}

					if (!found)
						MessageBox.Show(this, PKTestingResources.Strings.ClientSearchInvalidMessage,
										PKTestingResources.Strings.ClientSearchCaption);
				}
			}
		}

		/// <summary>
		/// With totals only, the mod tolerances are not used, so their inputs are disabled.
		/// </summary>
		private void chkTotalPriceOnly_CheckedChanged(object sender, EventArgs e)
		{
			nudModToleranceDollars.Enabled = !chkTotalPriceOnly.Checked;
			nudModTolerancePercent.Enabled = !chkTotalPriceOnly.Checked;
		}

		/// <summary>
		/// Exact matching only matters for nomenclature tests; GetTestClass sends its inverse as
		/// RunTotalOptionsNomenclatureCompare.
		/// </summary>
		private void cbRunNomenclatureTest_CheckedChanged(object sender, EventArgs e)
		{

			if (cbRunNomenclatureTest.Checked)
			{
				cbExactMatches.Enabled = true;
			}
			else
			{
				cbExactMatches.Enabled = false;
			}
			
		}

		private void chkUseGroups_CheckedChanged(object sender, EventArgs e)
		{
			UpdateUIForClientGroupings(chkUseGroups.Checked);
		}

		/// <summary>
		/// Updates the tests checkboxes based on client grouping needs.
		/// </summary>
		/// <param name="useGrouping">True if using groupings</param>
		private void UpdateUIForClientGroupings(bool useGrouping)
		{
			lblGroup.Enabled = useGrouping;
			cboGroup.Enabled = useGrouping;

			// update the client UI for the purpose of the PKTest - take the first client in the list
			cboClients.Enabled = !useGrouping;
			// Client search needs the remote connection and an enabled client list, the same rule
			// as in the Load handler.
			buttonClientSearch.Enabled = cboClients.Enabled && m_oAppObject.RemoteDataAccessSQL != null;
			if (useGrouping)
			{
				// can only have one mode, so turn a few off to make sure that remains
				if (cboClients.Items.Count > 0)
					cboClients.SelectedIndex = 0;

				chkPricing.Checked = false;
				chkTotalPriceOnly.Checked = false;
				chkRunDrawing.Checked = false;
				chkRunBOM.Checked = false;
				cbExactMatches.Checked = false;
				cbRunNomenclatureTest.Checked = false;

				if (chklstConformanceRules.CheckedListBox.CheckedItems != null)
				{
					for (var i = 0; i < chklstConformanceRules.CheckedListBox.Items.Count; i++)
						chklstConformanceRules.CheckedListBox.SetItemChecked(i, false);
				}
			}
			else if (cboGroup.Items.Count > 0)
				cboGroup.SelectedIndex = 0;
		}

		/// <summary>
		/// Loads the list of client groupings.
		/// </summary>
		private void LoadClientGroupings()
		{
			try
			{
				// Without a remote SQL connection no groupings are loaded.
				if (m_oAppObject.RemoteDataAccessSQL == null) // web app runs as sql
					return;

				cboGroup.Sorted = true;
				cboGroup.BeginUpdate();
				cboGroup.Items.Clear();

				// get all groupings and keep the ones that contain clients
				var retrieve = m_oAppObject.RemoteDataAccessSQL.GetAllClientGroupings(false, false, true, 0);
				if (retrieve.Count > 0)
				{
					foreach (var clientGrouping in retrieve)
						if (clientGrouping.ClientIDs != null && clientGrouping.ClientIDs.Count > 0)
							cboGroup.Items.Add(clientGrouping);

					var clientgrouping = new ClientGroupingForAdmin();
					cboGroup.Items.Insert(0, clientgrouping);
					cboGroup.SelectedItem = clientgrouping;
				}

				cboGroup.EndUpdate();
			}
			catch (Exception ex)
			{
				// Load errors are shown to the user, not thrown, so the form still opens.
				MessageBox.Show(
					string.Format(PKTestingResources.Strings.ErrorLoadingClientGrouping,
					              m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()) + ": " + ex.Message,
					this.Text);
			}
		}
	}
}
