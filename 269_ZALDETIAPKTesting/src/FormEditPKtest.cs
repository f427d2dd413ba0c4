/*
 * Runs an edit dialog for a single PK test: the PKTest passed to the constructor is copied into
 * the controls, the user can run the configurator to produce a unit configuration, BOM, drawing
 * and prices, and the object is written back only when OK passes validation. On load the context
 * list is filled, then LoadData runs, then LoadDefaults for a new test (PKTestID of 0), and then
 * the version info struct is read and FilterControls hides tabs. EditConfig, UpdatePrices and
 * ReGenerateBOM share the zipped byte arrays, product code, part number and simulated quantity
 * held in fields, and SaveData copies those fields to the PKTest. m_bLoading stops the
 * quantity-discount handlers from repricing while LoadData is filling the controls.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CallOldParadigm;
using System.Drawing;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.PKTesting
{
	public partial class FormEditPKtest : System.Windows.Forms.Form
	{
		#region Private Members
		/// <summary>
		/// Help file and topic that the HelpProvider set up in the constructor opens for this form.
		/// </summary>
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Testing.htm";
		private HelpProvider hpHelpProvider;

		private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;
		private CommonLibrary.PKTest oPKTest;
		private CommonLibrary.ConfiguratorTypes eType;
		private CommonLibrary.BusinessSegment m_oBusinessSegment;
		private string m_sMarketSegID;
		/// <summary>
		/// Zipped unit configuration. Null means the configurator has not produced one yet:
		/// EditData then refuses to save, and BOM regeneration and quantity repricing are skipped.
		/// </summary>
		private byte[] btUnitConfig;
		/// <summary>
		/// Zipped BOM, rebuilt by EditConfig, UpdatePrices or ReGenerateBOM and shown in
		/// bomControl1.
		/// </summary>
		private byte[] btUnitBOM;
		private byte[] btUnitDrawing;
		private string m_sProductCode;
		private int m_iPartNumber;
		private CommonLibrary.ConfiguratorClasses m_oConfiguratorClass;
		/// <summary>
		/// Simulated quantity for quantity discounts, written as the value of every line PK
		/// attribute and passed to SetupLinePKAttributes.
		/// </summary>
		private int m_iSimQty = 0;
		/// <summary>
		/// Text of txtQtyDiscounts captured when it gained focus; txtQtyDiscounts_Leave puts it
		/// back if the new entry fails validation.
		/// </summary>
		private string m_sSimQtyOldValue = string.Empty;
        /// <summary>
        /// Set by FilterControls and passed to the configurator calls, so it is only meaningful
        /// after the form has loaded.
        /// </summary>
        private bool m_bRunNomenclatureTest { get; set; }

        /// <summary>
        /// Starts empty; for the Configurator type LoadData replaces it with the PKTest's own list,
        /// and SaveData writes it back.
        /// </summary>
        private clsNameValueList m_oLinePKAttributes = new clsNameValueList();
	    /// <summary>
	    /// True only while LoadData runs, so the CheckedChanged event raised by setting
	    /// chkQtyDiscounts.Checked does not trigger a reprice.
	    /// </summary>
	    private bool m_bLoading;
        private bool m_bEnableBrandFiltering;
        private string m_sPKPath = string.Empty;
        private string _LatestPKVersion;
	    /// <summary>
	    /// Version used to look up configurator info. Text in txtPKVersion always wins and is
	    /// cached; only when the box is empty and nothing is cached is the newest local version for
	    /// this configurator type fetched.
	    /// </summary>
	    private string LatestPKVersion
	    {
	        get
	        {
	            if (!string.IsNullOrEmpty(txtPKVersion.Text))
	                _LatestPKVersion = txtPKVersion.Text;
	            else if (String.IsNullOrEmpty(_LatestPKVersion))
	                _LatestPKVersion = oAppObject.LocalDataAccess.GetNewestVersion(oAppObject.LocalDataAccess.GetConfiguratorID(eType), true, false).PKVersion.ToString();
	            return _LatestPKVersion;
	        }
	    }
        #endregion

        #region Constructors

        public FormEditPKtest(Icon icon, clsApplicationObject AppObject, PKTest pktest, ConfiguratorTypes type, BusinessSegment BusinessSegment, string marketSegID, ConfiguratorClasses ConfiguratorClass, bool EnableBrandFiltering)
		{
			// Must run first, because every later line touches controls it creates.
			InitializeComponent();
			hpHelpProvider = new HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
			this.Icon = icon;
			oAppObject = AppObject;
			oPKTest = pktest;
			eType = type;
			m_oBusinessSegment = BusinessSegment;
			m_sMarketSegID = marketSegID;
			m_bEnableBrandFiltering = EnableBrandFiltering;
			m_oConfiguratorClass = ConfiguratorClass;

			// With no pricing there is no drawing, so the drawing tab is dropped before
			// FilterControls may remove more.
			if (m_oConfiguratorClass == CommonLibrary.ConfiguratorClasses.Configurator_NoPricing)
			{
				// No Drawing / image tab
				this.tcAdditionalInfo.TabPages.Remove(this.tpDrawing);
			}

			// Only the Configurator type can choose a brand; other types keep the brand set on the
			// test.
			if (eType != CommonLibrary.ConfiguratorTypes.Configurator)
			{
				oPKTest.SyncPrice = false; // stop the text boxes attempting to update themselves on a Text change
				btnSelectBrand.Enabled = false;
			}
			// Limits the run time box to keystrokes that leave a parseable int, which lets
			// SaveData use int.Parse on it.
			txtRunTime.KeyPress += KeyPressedInt;
			// Dispose in the designer file removes this handler again.
			bomControl1.RegenerateBOM += bomControl1_RegenerateBOM;
            // Only run nomenclature when it needs to be run
		    if (IsRunNomenclature(pktest.PKTestGroupID))
		    {
		        var nomenclaturePKTestResultData = new NomenclaturePKTestResultData(); // Empty pktest results on init
		        // Shows the nomenclature results already stored on the test.
		        ProductSearchControl.LoadData(pktest.NomenclaturePKTestData);
		    }
		}

        /// <summary>
        /// Returns true when any brand available to the PK group's client defines nomenclature; an
        /// empty brand list gives false. The cached version struct is used when present, otherwise
        /// one is built.
        /// </summary>
        bool IsRunNomenclature(int pktestID)
        {
            var clientID = oAppObject.PKTestDataAccess.GetClientIDFromPKGroup(pktestID);
            bool res = false;
            var configStruct = m_oWnDConfigStruct ?? GetConfiguratorStruct();
            try
            {
                res = CommonFunctions.GetAvailableBrands(this, oAppObject, clientID, configStruct).Any(brand => brand.DefinesNomenclature);
            }
            catch
            {
                // A failed brand lookup leaves the product search tab in place rather than hiding
                // it.
                res = true; // default to true
            }
            return res;
        }

		#endregion

		#region Private Functions

		/// <summary>
		/// Removes tabs and shows controls according to user rights, application settings and the
		/// configurator type; it runs at the end of Load because it needs m_oWnDConfigStruct.
		/// </summary>
		private void FilterControls()
		{
			if (!oAppObject.User.Manufacturer)
			{
				// Only manufacturers see the BOM and drawing tabs; removing a tab that is already
				// gone has no effect.
				this.tcAdditionalInfo.TabPages.Remove(this.tpBOM);
				this.tcAdditionalInfo.TabPages.Remove(this.tpDrawing);
			}

			if (!oAppObject.AppConfig.UseCustomerListPrice)
			{
				this.tcAdditionalInfo.TabPages.Remove(this.tpCustomerList);
			}

            var qtyDiscounts = oAppObject.AppConfig.PKTestQtyDiscounts;
		    // The quantity discount controls are made visible only when the setting is on and the
		    // type is Configurator; otherwise their visibility stays as the designer set it.
		    if (qtyDiscounts && eType == ConfiguratorTypes.Configurator)
		    {
                txtQtyDiscounts.Visible = qtyDiscounts;
                chkQtyDiscounts.Visible = qtyDiscounts;
            }
		    m_bRunNomenclatureTest = false;
            // When no version struct could be built, the nomenclature flag stays false but the
            // product search tab is not removed.
            if (m_oWnDConfigStruct != null)
            {
                m_bRunNomenclatureTest = IsRunNomenclature(oPKTest.PKTestGroupID);
                if (!m_bRunNomenclatureTest)
                {
                    tcAdditionalInfo.TabPages.Remove(tpProductSearch);
                }
            }
        }
        #endregion

        #region Event Handlers

        /// <summary>
        /// Order matters: the context list must be bound before LoadData selects a value in it,
        /// defaults override loaded values for a new test, and the version struct is read after
        /// txtPKVersion holds the test's version.
        /// </summary>
        private void FormEditPKtest_Load(object sender, System.EventArgs e)
		{
			FillConfiguratorContext();
			LoadData();
			if ( oPKTest.PKTestID == 0 )
			{
				LoadDefaults();
			}
			// In the test harness the PK version is fixed, because -1 is used as the version
			// elsewhere.
			if ( oAppObject.RunningFromTestHarness )
			{
				butSelectPK.Enabled	= false;
			}
			
            m_oWnDConfigStruct = GetConfiguratorStruct();

            FilterControls();
		}

		private void KeyPressedInt(object sender, KeyPressEventArgs e)
		{
			TextBox tb = (TextBox) sender;

			// Each keystroke is tested by typing it at the caret over any selection and parsing the
			// result as an int. Backspace is always let through so the user can delete.
			if (e.KeyChar != (char) System.Windows.Forms.Keys.Back)      //allows backspace 
			{
                int val;
                // Example: with text "12", caret at the end and no selection, typing '3' gives
                // "123", which parses and is accepted; 'a' gives "12a", which fails, so Handled
                // discards the key. A lone '-' also fails, so a minus sign cannot be typed into an
                // empty box.
                if (!int.TryParse(tb.Text.Remove(tb.SelectionStart, tb.SelectionLength).Insert(tb.SelectionStart, e.KeyChar.ToString()), out val)) // checks to see if the number parses to an Int
                    e.Handled = true;
			}
		}

		void bomControl1_RegenerateBOM()
		{
			// When the user decides to regenerate the BOM, they may only do so
			// if this is for the Configurator
			// and if Configurator has already been run (i.e. BOM is possible).
			if ( eType == ConfiguratorTypes.Configurator && btUnitConfig != null)
			{
				ReGenerateBOM();
			}
		}

		/// <summary>
		/// Fills the context drop-down from the WebConfiguratorContext enum, leaving out
		/// WEBPLUSCONNECT, keyed by localized name so the name is displayed and SelectedValue
		/// returns the enum's int.
		/// </summary>
		private void FillConfiguratorContext()
		{
			cboContext.Items.Clear();
			
			Dictionary<string, int> dict = new Dictionary<string, int>();

			foreach (int wcc in Enum.GetValues(typeof(CommonLibrary.WebConfiguratorContext)))
			{
				// Dictionary.Add throws if two enum values share a localized name.
				if (wcc != (int)ZALDETIA.CommonLibrary.WebConfiguratorContext.WEBPLUSCONNECT)
					dict.Add(ZALDETIA.CommonLibrary.EnumUIStaticLibrary.GetLocalizedName((ZALDETIA.CommonLibrary.WebConfiguratorContext)wcc, CommonLibraryResources.Strings.ResourceManager), wcc);
			}

			cboContext.DataSource = new BindingSource(dict, null);
			cboContext.DisplayMember = "Key";
			cboContext.ValueMember = "Value";
		}

		/// <summary>
		/// Called only for a new test, after LoadData, so these values replace whatever LoadData
		/// copied from the empty PKTest.
		/// </summary>
		private void LoadDefaults()
		{
            txtPKVersion.Text = oAppObject.LocalDataAccess.GetNewestVersion(oAppObject.LocalDataAccess.GetConfiguratorID(eType), true, false).PKVersion.ToString();
			btUnitConfig = null;
			btUnitDrawing = null;
			btUnitBOM = null;
			txtRunTime.Text = "0";
			m_sProductCode = "";
			// With brand filtering on, the brand stays empty, and butEditConfig_Click refuses to
			// run the configurator until one is selected.
			if (!m_bEnableBrandFiltering)
				txtBrand.Text = "0";
		}

	    /// <summary>
	    /// Version info for the latest PK version, set in Load. It is null until then, and while
	    /// null the brand button does nothing and the product search tab is kept.
	    /// </summary>
	    private ConfiguratorStruct m_oWnDConfigStruct;

		private void LoadData()
		{
			m_bLoading = true;
			btUnitConfig = oPKTest.UnitConfigurationNative;
			btUnitDrawing = oPKTest.DrawingNative;
			btUnitBOM = oPKTest.BOMNative;
			m_sProductCode = oPKTest.ProductCode;
			m_iPartNumber = oPKTest.PartNumber;
			// Works because FillConfiguratorContext has already bound the int values as
			// ValueMember.
			cboContext.SelectedValue = (int)oPKTest.ConfiguratorContext;
			txtRunTime.Text = oPKTest.MaxRunTime.ToString();
			txtName.Text = oPKTest.Name;
			txtPKVersion.Text = oPKTest.PKVersion.ToString();
			txtComment.Text = oPKTest.Comment;
			// A new test with BrandID 0 leaves the brand box blank; an existing test shows its
			// brand even when it is 0.
			if (oPKTest.BrandID > 0 || oPKTest.PKTestID != 0)
			{
				txtBrand.Text = oPKTest.BrandID.ToString();
			}
			
			if (eType == CommonLibrary.ConfiguratorTypes.Configurator)
			{
				m_oLinePKAttributes = oPKTest.LinePKAttributes;
				// Only the first attribute is read. Its value becomes the simulated quantity when
				// it parses to a positive int; for example "5" checks the box and sets m_iSimQty
				// to 5, while "0" or text leaves the box unchecked.
				if (m_oLinePKAttributes.Count > 0)
				{
					int val = 0;
					int.TryParse(m_oLinePKAttributes[0].Value, out val);
					if (val > 0)
					{
						chkQtyDiscounts.Checked = true;
						txtQtyDiscounts.Text = m_oLinePKAttributes[0].Value; 
						m_iSimQty = val;
					}
				}
			}

			if (oAppObject.User.Manufacturer)
			{
				priceModsControl1.LoadData(oPKTest, false, false);
			}
			else
			{
				priceModsControl1.LoadData(oPKTest, false, true);
			}
			// The BOM control also receives the test's override flag, which EditConfig and
			// UpdatePrices read back through OverRideBOM.
			bomControl1.LoadData(oPKTest, oPKTest.BOMOverRide);
			unitImageControl1.LoadData(oPKTest);
			
			priceModsControlCustomer.LoadData(oPKTest, true, true);
			priceModsControlCustomer.SetPrice(oPKTest.PriceCustomer);
			m_bLoading = false;
		}

		/// <summary>
		/// The dialog closes with OK only after validation and saving succeed; on a failed check it
		/// stays open.
		/// </summary>
		private void butOK_Click(object sender, System.EventArgs e)
		{
			if (EditData())
			{
				SaveData();
				this.DialogResult = DialogResult.OK;
			}
		}

		private void SaveData()
		{
			oPKTest.Name = txtName.Text;			
			// txtPKVersion is read-only and only ever filled from int values, so the parse expects
			// a number here.
			oPKTest.PKVersion = int.Parse(txtPKVersion.Text);
			oPKTest.UnitConfigurationNative = btUnitConfig;
			oPKTest.DrawingNative = btUnitDrawing;
			oPKTest.ProductCode = m_sProductCode;
			oPKTest.PartNumber = m_iPartNumber;
			oPKTest.ConfiguratorContext = (ZALDETIA.CommonLibrary.WebConfiguratorContext)cboContext.SelectedValue;
			
			// An empty run time box saves as 0; otherwise KeyPressedInt has kept the text to an
			// int.
			if (txtRunTime.Text.Trim().Length > 0)
			{
				oPKTest.MaxRunTime = int.Parse(txtRunTime.Text);
			}
			else
			{
				oPKTest.MaxRunTime = 0;
			}

			int val = 0;
			// A missing or non-numeric brand saves as 0.
			if (txtBrand.Text.Length > 0 && int.TryParse(txtBrand.Text, out val))
			{
				oPKTest.BrandID = val;
			}
			else
			{
				oPKTest.BrandID = 0;	
			}

			if (eType == CommonLibrary.ConfiguratorTypes.Configurator)
			{
				oPKTest.LinePKAttributes = m_oLinePKAttributes;
			}

			oPKTest.Comment = txtComment.Text.Trim();

			// Each child control writes its own state to the objects it was loaded with.
			priceModsControl1.SaveData();
			bomControl1.SaveData();
			unitImageControl1.SaveData();
			priceModsControlCustomer.SaveData();

            // Nomenclature results are copied only while the product search control is enabled.
            if (ProductSearchControl.Enabled)
            {
                oPKTest.NomenclaturePKTestData = ProductSearchControl.NomenclaturePKTestData;
            }
		}

		/// <summary>
		/// Checks run in order and stop at the first failure; name and unit configuration show
		/// their own messages, the child controls report their own.
		/// </summary>
		private bool EditData()
		{
			bool bEdited = true;

			if ( txtName.Text.Length == 0 )
			{
				MessageBox.Show(this, PKTestingResources.Strings.ANameIsRequired);
				bEdited = false;
			}
			if ( bEdited && btUnitConfig == null )
			{
				MessageBox.Show(this, PKTestingResources.Strings.AUnitMustBeConfigured);
				bEdited = false;
			}
			if ( bEdited )
			{
				bEdited = priceModsControl1.EditData();
			}
			if (bEdited)
			{
				bEdited = unitImageControl1.EditData();
			}
			if ( bEdited )
			{
				bEdited = bomControl1.EditData();
			}

            if (bEdited && ProductSearchControl.Enabled)
            {
                bEdited = ProductSearchControl.EditData();
            }
			
			return bEdited;
		}

		private void butEditConfig_Click(object sender, System.EventArgs e)
		{
			// No brand, no configurator run: a new test under brand filtering starts with an empty
			// brand.
			if (string.IsNullOrEmpty(txtBrand.Text))
			{
				MessageBox.Show(this, PKTestingResources.Strings.BrandNotSelected, PKTestingResources.Strings.CoverageMap, MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			// Non-Configurator types may run the configurator only once, to create the unit; the
			// Configurator type may edit it again.
			if ( eType == CommonLibrary.ConfiguratorTypes.Configurator ||   // If Configurator, then allow user to fine tune what is already there
				btUnitConfig == null )							// If allowing new configurator moves from the PK Testing dialog, then only allow configurator to be run once
			{
				bool bKeepConfigurator = false;
				if ( priceModsControl1.HasPrices() )					// if prices have been generated...
				{
					if (MessageBox.Show(this, PKTestingResources.Strings.KeepExistingPrice, PKTestingResources.Strings.Edit, MessageBoxButtons.YesNo) == DialogResult.Yes)
					{
						bKeepConfigurator = true;			// ... ask the user if they want to keep them
					}
				}
				EditConfig(bKeepConfigurator);
			}
			else
				ZALDETIA.CommonLibrary.ZALDETIABox.Show(PKTestingResources.Strings.ThisItemCannotBeEditedAfterItHasBeenCreated, PKTestingResources.Strings.Error);
		}

		/// <summary>
		/// Rebuilds only the BOM from the current unit configuration with the PK version in
		/// txtPKVersion, then hands it to bomControl1; prices and drawing are untouched.
		/// </summary>
		private void ReGenerateBOM()
		{
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			
			ConfiguratorStruct oStruct = oAppObject.LocalDataAccess.GetVersionInfo(oAppObject.LocalDataAccess.GetVersionID(int.Parse(txtPKVersion.Text), eType));

			clsLineItemMaster oTempMaster = new clsLineItemMaster();
			oTempMaster.ProductKnowledgeVer = oStruct.PKVersion;
			oTempMaster.ConfiguratorID = oStruct.ConfiguratorID;
			oTempMaster.ConfiguratorVersion = oStruct.Version;
			oTempMaster.ConfiguratorClass = m_oConfiguratorClass;

			CallConfigurator oConfiguratorControl = null;

			// In the test harness both the struct and the line master use -1 as the PK version.
			if (oAppObject.RunningFromTestHarness)
			{
				oStruct.PKVersion = -1;
				oTempMaster.ProductKnowledgeVer = -1;
			}

			if (txtBrand.Text.Length > 0)
			{
				int val = 0;
				int.TryParse(txtBrand.Text, out val);
				oTempMaster.BrandID = val;
			}

			oTempMaster.UnitConfiguration = Zip.UnZipData(btUnitConfig);

			Guid clientID;
			clientID = oAppObject.PKTestDataAccess.GetClientIDFromPKGroup(oPKTest.PKTestGroupID);

			// The user's configurator security is set for this PK group's client before the
			// configurator is created.
			oAppObject.User.ConfiguratorSecurityXML = oAppObject.DataAccess.GetUserClientSecurity(clientID);

			clsQuotation oSimQuote = CommonFunctions.GetQuote(oAppObject, clientID, m_oBusinessSegment, m_sMarketSegID, chkQtyDiscounts.Checked);
			oConfiguratorControl = CommonFunctions.GetCallConfigurator(oStruct, oAppObject, oSimQuote, this.Handle);
			btUnitBOM = Zip.ZipData(oConfiguratorControl.GenerateBOM(oTempMaster));

			// load it into the BOM control
			bomControl1.CurrentBOM = btUnitBOM;

			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Runs the configurator for the test's unit and, on success, refreshes the configuration,
		/// product code, part number, BOM, drawing, line attributes, prices and nomenclature
		/// results. It first checks that the PK version exists locally and that its files are
		/// present.
		/// </summary>
		private void EditConfig(bool KeepConfiguratorData)
		{
			int PKVersion								= int.Parse(txtPKVersion.Text);
			ConfiguratorStruct oStruct					= CommonFunctions.GetVersionInfo(this, oAppObject, PKVersion, eType);
			oStruct.ClassToLoad							= m_oConfiguratorClass;

			if (oStruct.Version == Guid.Empty)
			{
				MessageBox.Show(this, PKTestingResources.Strings.PK + txtPKVersion.Text + PKTestingResources.Strings.IsNotAvailableOnTheLocalMachine, PKTestingResources.Strings.MissingPK);			
				return;
			}
			else if (!oAppObject.LocalDataAccess.CheckForPKVersion(oStruct.ConfiguratorID, int.Parse(txtPKVersion.Text), false, false, null))
			{
				MessageBox.Show(this, PKTestingResources.Strings.RequiredFilesAreMissingForPK + txtPKVersion.Text + ".", PKTestingResources.Strings.MissingPK);
				return;
			}

			clsLineItemMaster	oTempMaster		= new clsLineItemMaster();
			clsLineItem		oTempLine		= null;

			oTempMaster.ProductKnowledgeVer = oStruct.PKVersion;
			oTempMaster.ConfiguratorID = oStruct.ConfiguratorID;
			oTempMaster.ConfiguratorVersion = oStruct.Version;
			oTempMaster.ConfiguratorClass = m_oConfiguratorClass;

			if (oAppObject.RunningFromTestHarness)
			{
				oStruct.PKVersion = -1;
				oTempMaster.ProductKnowledgeVer = -1;
			}

			if (txtBrand.Text.Length > 0)
			{
				int val = 0;
				int.TryParse(txtBrand.Text, out val);
				oTempMaster.BrandID = val;
			}

			Guid clientID;
			clientID = oAppObject.PKTestDataAccess.GetClientIDFromPKGroup(oPKTest.PKTestGroupID);

			oAppObject.User.ConfiguratorSecurityXML = oAppObject.DataAccess.GetUserClientSecurity(clientID);

			clsQuotation oSimQuote = CommonFunctions.GetQuote(oAppObject, clientID, m_oBusinessSegment, m_sMarketSegID, chkQtyDiscounts.Checked);
			CallConfigurator	oConfiguratorControl	= CommonFunctions.GetCallConfigurator(oStruct, oAppObject, oSimQuote, this.Handle);
			oConfiguratorControl.WebContext				= (WebConfiguratorContext)cboContext.SelectedValue;
			
			bool bResult = false;
			NomenclaturePKTestResultData nomenclaturePktestResultData = null;
		    // An existing configuration is reopened for editing; otherwise a new unit is made by
		    // the branch for the configurator type.
		    if (btUnitConfig != null)
		    {
		        oTempMaster.UnitConfiguration = Zip.UnZipData(btUnitConfig);
		        oTempMaster.ConfiguratorClass = m_oConfiguratorClass;
                CallConfiguratorEditParams callConfiguratorEditParams = new CallConfiguratorEditParams
		        {
		            KeepPrices = false,
		            LineItemMaster = oTempMaster,
		            LockMullType = false,
		            ReadOnly = false,
                    RunNomenclaturePKTest = m_bRunNomenclatureTest
                };
                bResult = oConfiguratorControl.CallConfiguratorEditLineItemMaster(callConfiguratorEditParams);
		        oTempMaster = callConfiguratorEditParams.LineItemMaster;
                nomenclaturePktestResultData = callConfiguratorEditParams.NomenclaturePKTestData;
            }
		    else if (oStruct.ConfiguratorType == 8 /* 8==dwVersionBridgeType */ || oStruct.ConfiguratorType == 9 /* dwVersionNOPriceBridgeType */)
		    {
		        LineItemMasterList lineItemMasterList = new LineItemMasterList();
		        CallConfiguratorNewParams callConfiguratorNewParams = new CallConfiguratorNewParams
		        {
		            AllowMultiSelect = false,
		            IsDealerQuoteLine = false,
		            LineItemMaster = oTempMaster,
		            LineItemMasterList = lineItemMasterList,
		            SpecialOrder = false
		        };
                bResult = oConfiguratorControl.NewLineItemMasterMulti(callConfiguratorNewParams);
		        lineItemMasterList = callConfiguratorNewParams.LineItemMasterList;
		        oTempMaster = callConfiguratorNewParams.LineItemMaster;
		        if (bResult)
		            oTempMaster = lineItemMasterList[0];
		    }
		    else if (oStruct.ConfiguratorType == 12 /* Value Adds have their own cost engine */)
		    {
		        oTempLine = new clsLineItem();
		        oTempMaster.LineItems.Add(oTempLine);
		        bResult = oConfiguratorControl.AddValueAdd(ref oTempMaster, ref oTempLine, oSimQuote.ClientID, Guid.Empty, false, false);
		        if (bResult)
		        {
		            m_sProductCode = ((clsLineItem)oTempLine.LineItems[0]).ProductCode;
		            m_iPartNumber = ((clsLineItem)oTempLine.LineItems[0]).PartNumber;
		        }
		    }
		    else
		    {
		        CallConfiguratorNewParams callConfiguratorNewParams = new CallConfiguratorNewParams
		        {
		            IsDealerQuoteLine = false,
		            LineItemMaster = oTempMaster,
		            SpecialOrder = false,
                    RunNomenclaturePKTest = m_bRunNomenclatureTest
                };
                bResult = oConfiguratorControl.NewLineItemMasterSingle(callConfiguratorNewParams);
		        oTempMaster = callConfiguratorNewParams.LineItemMaster;
                nomenclaturePktestResultData = callConfiguratorNewParams.NomenclaturePKTestData;
            }
            
		    // Nothing changes unless the configurator reports success, so a cancelled run keeps
		    // the previous state.
		    if (bResult)
		    {
                btUnitConfig = Zip.ZipData(oTempMaster.UnitConfiguration);
		        if (oStruct.ConfiguratorType != 12 /* Value Adds have their own cost engine */)
		        {
		            m_sProductCode = ((clsLineItem) oTempMaster.LineItems[0]).ProductCode;
		            m_iPartNumber = ((clsLineItem) oTempMaster.LineItems[0]).PartNumber;
		        }
		        if (oStruct.ConfiguratorType == (int) ConfiguratorTypes.Configurator)
		        {
		            // A BOM the user has overridden is kept; otherwise a fresh one replaces it.
		            if (!bomControl1.OverRideBOM)
		                btUnitBOM = Zip.ZipData(oConfiguratorControl.GenerateBOM(oTempMaster));

		            btUnitDrawing = Zip.ZipData(GetUnitDrawing(oTempMaster.SerializedDrawingPrimes));
		            SetupLinePKAttributes(oTempMaster);
		        }
		        // When the user chose to keep existing prices, the price controls keep their
		        // values while configuration, BOM and drawing are still replaced.
		        if (!KeepConfiguratorData)
		        {
		            if (oStruct.ConfiguratorType != 12)
		            {
		                priceModsControl1.LoadData(CommonFunctions.GetPriceMods(oTempMaster), false, false);
		                priceModsControl1.SetPrice(CommonFunctions.GetPrice(oTempMaster));

		                priceModsControlCustomer.LoadData(CommonFunctions.GetPriceModsCustomer(oTempMaster), true, true);
		                priceModsControlCustomer.SetPrice(CommonFunctions.GetPriceCustomer(oTempMaster));
		            }
		            else
		            {
		                priceModsControl1.LoadData(CommonFunctions.GetPriceModsForValueAdd(oTempMaster), false, false);
		                priceModsControl1.SetPrice(CommonFunctions.GetPriceForValueAdd(oTempLine));

		                priceModsControlCustomer.LoadData(CommonFunctions.GetPriceModsCustomer(oTempMaster), true, true);
		                priceModsControlCustomer.SetPrice(CommonFunctions.GetPriceForValueAddCustomer(oTempLine));
		            }
		        }
		        // Whether or not it was regenerated, the current BOM and drawing are reloaded into
		        // their controls.
		        bomControl1.LoadData(btUnitBOM, true);
		        unitImageControl1.LoadData(btUnitDrawing);

		        if (m_bRunNomenclatureTest)
		        {
		            ProductSearchControl.LoadData(nomenclaturePktestResultData);
		        }
		    }
        }

        /// <summary>
        /// Reprices the existing configuration after the simulated quantity changes, passing the
        /// test's line PK attributes on the quote, and then rebuilds configuration, BOM (unless
        /// overridden), drawing and both price lists. Callers only reach it when btUnitConfig is
        /// set, since it unzips that array.
        /// </summary>
        private void UpdatePrices(bool KeepConfiguratorData)
		{
			int PKVersion								= int.Parse(txtPKVersion.Text);
			ConfiguratorStruct oStruct					= oAppObject.LocalDataAccess.GetVersionInfo(oAppObject.LocalDataAccess.GetVersionID(PKVersion, eType));
			oStruct.ClassToLoad							= m_oConfiguratorClass;

			if (oStruct.Version == Guid.Empty)
			{
				MessageBox.Show(this, PKTestingResources.Strings.PK + txtPKVersion.Text + PKTestingResources.Strings.IsNotAvailableOnTheLocalMachine, PKTestingResources.Strings.MissingPK);			
				return;
			}

			clsLineItemMaster	oTempMaster				= new clsLineItemMaster();
			oTempMaster.ProductKnowledgeVer = oStruct.PKVersion;
			oTempMaster.ConfiguratorID = oStruct.ConfiguratorID;
			oTempMaster.ConfiguratorVersion = oStruct.Version;

			if (oAppObject.RunningFromTestHarness)
			{
				oStruct.PKVersion = -1;
				oTempMaster.ProductKnowledgeVer = -1;
			}

			if (txtBrand.Text.Length > 0)
			{
				int val = 0;
				int.TryParse(txtBrand.Text, out val);
				oTempMaster.BrandID = val;
			}

			Guid clientID;
			clientID = oAppObject.PKTestDataAccess.GetClientIDFromPKGroup(oPKTest.PKTestGroupID);

			oAppObject.User.ConfiguratorSecurityXML = oAppObject.DataAccess.GetUserClientSecurity(clientID);
			
			clsQuotation oSimQuote = CommonFunctions.GetQuote(oAppObject, clientID, m_oBusinessSegment, m_sMarketSegID, chkQtyDiscounts.Checked);

			oSimQuote.LinePKAttributes = oPKTest.LinePKAttributes;

			CallConfigurator	oConfiguratorControl	= CommonFunctions.GetCallConfigurator(oStruct, oAppObject, oSimQuote, this.Handle);

			oTempMaster.UnitConfiguration = Zip.UnZipData(btUnitConfig);
			oTempMaster.ConfiguratorClass = m_oConfiguratorClass;

			string msgString = null;
			// Nothing is refreshed if UpdatePrice returns false.
			if (oConfiguratorControl.UpdatePrice(ref oTempMaster, false, false, false, ref msgString, false))
			{
				btUnitConfig = Zip.ZipData(oTempMaster.UnitConfiguration);
				if (!bomControl1.OverRideBOM)
				{
					btUnitBOM = Zip.ZipData(oConfiguratorControl.GenerateBOM(oTempMaster));
				}

				btUnitDrawing = Zip.ZipData(GetUnitDrawing(oTempMaster.SerializedDrawingPrimes));
				SetupLinePKAttributes(oTempMaster);

				{
					priceModsControl1.LoadData(CommonFunctions.GetPriceMods(oTempMaster), false, false);
					priceModsControl1.SetPrice(CommonFunctions.GetPrice(oTempMaster));

					priceModsControlCustomer.LoadData(CommonFunctions.GetPriceModsCustomer(oTempMaster), true, true);
					priceModsControlCustomer.SetPrice(CommonFunctions.GetPriceCustomer(oTempMaster));
				}
				bomControl1.LoadData(btUnitBOM, true);
				unitImageControl1.LoadData(btUnitDrawing);
			}
		}

		/// <summary>
		/// Reads the whole primes stream from its start and decodes it as UTF-8; a null or empty
		/// stream gives an empty string, which is still zipped by the callers.
		/// </summary>
		private string GetUnitDrawing(System.IO.Stream Primes)
		{
			string sUnitDrawing = string.Empty;
			if (Primes != null && Primes.Length > 0)
			{
				byte[] rawData = new byte[(int)Primes.Length];
				Primes.Position = 0;
				Primes.Read(rawData, 0, (int)Primes.Length);

				sUnitDrawing = System.Text.Encoding.UTF8.GetString(rawData);
			}
			return sUnitDrawing;
		}

		/// <summary>
		/// Lets the user pick a locally available PK version for this configurator type; cancelling
		/// leaves the version unchanged.
		/// </summary>
		private void butSelectPK_Click(object sender, System.EventArgs e)
		{
			ConfiguratorStruct oTempStruct	= new ConfiguratorStruct();
			oTempStruct.ConfiguratorID		= oAppObject.LocalDataAccess.GetConfiguratorID(eType);

            WeltaRia.ChooseConfiguratorVersion oFormChooseVersion = new WeltaRia.ChooseConfiguratorVersion(this.Icon, oTempStruct, oAppObject, false);
			if (oFormChooseVersion.ShowDialog(this) == DialogResult.OK)
			{
				txtPKVersion.Text = oFormChooseVersion.Configurator.PKVersion.ToString();
			}
		}

		/// <summary>
		/// The wait cursor is restored in finally even if brand selection throws; cancelling the
		/// selection leaves the brand text unchanged.
		/// </summary>
		private void btnSelectBrand_Click(object sender, EventArgs e)
		{
		    Cursor.Current = Cursors.WaitCursor;

            try
            {
                if (m_oWnDConfigStruct != null)
                {
					Guid clientID;
					clientID = oAppObject.PKTestDataAccess.GetClientIDFromPKGroup(oPKTest.PKTestGroupID);

                    var brand = CommonFunctions.SelectBrand(this, oAppObject, clientID, m_oWnDConfigStruct, m_bEnableBrandFiltering);
                    if (brand != null)
                    {
                        txtBrand.Text = brand.BrandID.ToString();
                    }
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
		}

        /// <summary>
        /// In the test harness the version number passed is always -1; returns null only when no
        /// version can be found.
        /// </summary>
        private ConfiguratorStruct GetConfiguratorStruct()
	    {
	        if (!string.IsNullOrEmpty(LatestPKVersion))
	        {
	            var version = oAppObject.RunningFromTestHarness ? -1 : Int32.Parse(LatestPKVersion);
	            return CommonFunctions.GetVersionInfo(this, oAppObject, version, eType);
	        }
	        return null;
	    }

        /// <summary>
        /// Accepts an int of at least minValue: with zeroOK false, "5" sets m_iSimQty to 5 and
        /// returns true, while "0" or "abc" shows the message with 1 and returns false.
        /// </summary>
        private bool ValidateQtyDiscountsValue(bool zeroOK)
        {
            bool bOK = true;
            int oldValue = -1;
            int minValue = zeroOK ? 0 : 1;   //Testharness excludes zero, the Window client allows it.
            int qty;
            if (int.TryParse(txtQtyDiscounts.Text, out qty))
            {
                if (qty < minValue)
                {
                    bOK = false;
                }
            }
            else
            {
                bOK = false;
            }

            if (bOK)
            {
                m_iSimQty = qty;
            }

            if (!bOK)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(PKTestingResources.Strings.TheValueYouHaveEnteredIsInvalidPleaseEnterAnIntegerGreaterThanOrEqualTo + minValue.ToString() + ".", PKTestingResources.Strings.InputValidation);
            }
            else if (oldValue == m_iSimQty)
            {
                bOK = false;
            }

            return bOK;
        }

        private void SetupLinePKAttributes(clsLineItemMaster itemMaster)
        {
            CommonFunctions.SetupLinePKAttributes(itemMaster, m_oLinePKAttributes, m_iSimQty);
        }

        /// <summary>
        /// Every attribute gets the same value; for m_iSimQty 3, each value becomes "3".
        /// </summary>
        private void UpdateLinePKAttributeValues()
        {
            foreach (clsNameValue nv in m_oLinePKAttributes)
            {
                nv.Value = m_iSimQty.ToString();
            }
        }

        /// <summary>
        /// A valid quantity updates m_iSimQty even without a configuration, but repricing needs
        /// one; an invalid entry restores the text saved on focus.
        /// </summary>
        private void txtQtyDiscounts_Leave(object sender, System.EventArgs e)
        {
            if (m_bLoading == false)
            {
                if (ValidateQtyDiscountsValue(false))
                {
                    if (btUnitConfig != null)
                    {
                        UpdateLinePKAttributeValues();
                        UpdatePrices(false);
                    }
                }
                else
                {
                    txtQtyDiscounts.Text = m_sSimQtyOldValue;
                }
            }
        }

        /// <summary>
        /// Unchecking resets the quantity to 1 and reprices at once when a configuration exists;
        /// checking only enables the box, and pricing waits for Leave.
        /// </summary>
        private void chkQtyDiscounts_CheckedChanged(object sender, System.EventArgs e)
        {
            if (m_bLoading == false)
            {
                txtQtyDiscounts.Enabled = chkQtyDiscounts.Checked;
                if (chkQtyDiscounts.Checked == false)
                {
                    txtQtyDiscounts.Text = "1";
                    m_iSimQty = 1;
                    if (btUnitConfig != null)
                    {
                        UpdateLinePKAttributeValues();
                        UpdatePrices(false);
                    }
                }
            }
        }

        /// <summary>
        /// Called when Quantity discount gets focus.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txtQtyDiscounts_Enter(object sender, System.EventArgs e)
        {
            // Saved so txtQtyDiscounts_Leave can restore it when the new entry is rejected.
            m_sSimQtyOldValue = txtQtyDiscounts.Text;
        }

        #endregion
	}
}
