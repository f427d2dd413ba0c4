#region

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using TenTec.Windows.iGridLib;

#endregion

namespace ZALDETIA.AdministrativeUI
{
	public class CtrlCentralizedProductFilterRules : UserControl
	{
		#region Private Fields
		/// <summary>
		/// Grid row pattern for rule attributes
		/// </summary>
		private iGRowPattern m_oRuleRowPattern;

		/// <summary>
		/// Rule attributes col key for rule ID
		/// </summary>
		private const string COLKEY_ID = "id";

		/// <summary>
		///  Rule attributes col key for the targets and actions
		/// </summary>
		private const string COLKEY_TARGETACTION = "tar";

		/// <summary>
		/// Rule attributes col key for the condition
		/// </summary>
		private const string COLKEY_CONDITION = "co";

		/// <summary>
		///  Rule attributes col key for the rule order
		/// </summary>
		private const string COLKEY_ORDER = "order";

		/// <summary>
		/// Indicates if changes were made to rule order and need to be saved
		/// </summary>
		private bool m_Dirty = false;

		/// <summary>
		/// Current lock placed on page
		/// </summary>
		private Lock m_Lock = null;

		// XML elements and attributes
		private const string m_sBrand = "Brand";
		private const string m_sName = "Name";
		private const string m_sBackendName = "BackendName";
		private const string m_sID = "ID";
		private const string m_sRules = "Rules";
		private const string m_sRule = "Rule";
		private const string m_sRuleID = "RuleID";
		private const string m_sRuleOrder = "RuleOrder";
		private const string m_sTargetActionDescription = "TargetActionDescription";
		private const string m_sConditionDescription = "ConditionDescription";
		private const string m_sClientHierarchyID = "ClientHierarchyID";
		private const string m_sAllClients = "AllClients";
		private const string m_sObjectGuidID1 = "ObjectGuidID1";
		private const string m_sObjectGuidID2 = "ObjectGuidID2";
		private const string m_sObjectInt1 = "ObjectInt1";
		private const string m_sObjectInt2 = "ObjectInt2";
		private const string m_sEffectiveDate = "EffectiveDate";
		private const string m_sEndDate = "EndDate";
		private const string m_sLinkType = "LinkType";
		private const string m_sAction = "Action";
		private const string m_sClientGroupingIDs = "ClientGroupingIDs";
		private const string m_sClientGroupingID = "ID";
		private const string m_sClientIDs = "ClientIDs";
		private const string m_sClientID = "ID";
		/// <summary>
		/// m_sTargetType and m_sActionType are used only as field names in import error messages.
		/// They share their text with m_sLinkType and m_sAction.
		/// </summary>
		private const string m_sTargetType = "LinkType";
		private const string m_sActionType = "Action";

		/// <summary>
		/// Indicates the user has view rights only
		/// </summary>
		private bool m_bReadOnly = false;

		/// <summary>
		/// Indicates the selected brand could not be locked
		/// </summary>
		private bool m_bIsLocked = false;

		// Security keys
		private const string sManageCentralizedProductFilterRules = "ManageCentralizedProductFilterRules";
		private const string sViewCentralizedProductFilterRules = "ViewCentralizedProductFilterRules";

		private clsApplicationObject m_oAppObject;
		private List<Clients> m_oAllClients;
		private ClientGroupingForAdminList m_oAllClientGroupings;
		private int m_iBrandID;
		private const int iMaxWidth_ID = 200;
		private CallConfigurator m_oCNP;
		private Icon m_oIcon;
		#endregion

		#region Public Properties

		/// <summary>
		/// Gets or sets the icon.
		/// If the icon isn't set, it tries to use the parent form's icon an returns that.
		/// </summary>
		/// <value>The icon.</value>
		private Icon Icon
		{
			get
			{
				// On first read this falls back to the hosting form's icon, so the control must be
				// on a form by then. The result is kept in m_oIcon.
				if (m_oIcon == null) {
					m_oIcon = this.ParentForm.Icon;
				}
				return m_oIcon;
			}
			set { m_oIcon = value; }
		}

		#endregion

		#region Constructor/Properties

		private List<int> m_lstBrandsWithPKReleased = new List<int>();
		private string m_sOverridePath = string.Empty;

		public CtrlCentralizedProductFilterRules()
		{
			InitializeComponent();
		}

		public CtrlCentralizedProductFilterRules(ZALDETIA.ApplicationObject.clsApplicationObject appObject, Icon Icon)
		{
			InitializeComponent();
			m_oAppObject = appObject;
			this.Icon = Icon;
			// LoadData runs inside the constructor, so brands are fetched and the first item
			// selected while the control is being created.
			LoadData();
		}

		public CtrlCentralizedProductFilterRules(ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration config, ZALDETIA.User.clsUser user, ZALDETIA.IDataAccess.ARemoteDataAccessSQL remoteDataAccessSQL, string overridePath)
		{
			InitializeComponent();
			// This builds its own application object from the parts passed in. Only this
			// constructor sets m_sOverridePath, which is passed on to the edit form and the
			// configurator.
			m_oAppObject = new clsApplicationObject(true);
			m_oAppObject.AppConfig = config;
			m_oAppObject.User = user;
			m_oAppObject.RemoteDataAccessSQL = remoteDataAccessSQL;
			m_sOverridePath = overridePath;
			LoadData();
		}

		/// <summary>
		/// Initial Load of Grid data
		/// </summary>
		private void LoadData()
		{
			// Set UI text for the Centralized Store View depending on what the client called the store.
			btnClientView.Text = string.Format(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ClientView, StringExtensions.ToTitleCase(m_oAppObject.AppConfig.SystemNameClientSingular));

			//Build helper grids and menus
			BuildRuleGrid();
			LoadBrands();

			//Disable everything until a brand is selected
			EnableDisableMenuItems(false, false);

			// There may be an exception to the authorization for edit permission
			m_bReadOnly = !m_oAppObject.User.ValidateSecurity(sManageCentralizedProductFilterRules);

			// Without manage rights the page is read-only for every brand, and the brand lock is
			// never taken.
			if (m_bReadOnly) {
				EnableReadOnlyMode(m_bReadOnly);
			}

			// This selects the placeholder text item, which is still first because brands are
			// appended after it. The change handler then takes its non-brand branch and clears the
			// grid.
			cboBrand.SelectedItem = cboBrand.Items[0];
		}

		/// <summary>
		/// Sets up  to read-only mode is the user has read-only rights only
		/// </summary>
		/// <param name="bReadOnly">Read only indicator</param>
		private void EnableReadOnlyMode(bool bReadOnly)
		{
			//read-only mode
			btnAdd.Visible = !bReadOnly;
			btnCopy.Visible = !bReadOnly;
			btnDelete.Visible = !bReadOnly;
			btnRestoreOrder.Visible = !bReadOnly;
			btnMoveUp.Visible = !bReadOnly;
			btnMoveDown.Visible = !bReadOnly;
			mnuAdd.Visible = !bReadOnly;
			mnuCopy.Visible = !bReadOnly;
			mnuDelete.Visible = !bReadOnly;
			cboImportExport.Visible = !bReadOnly;
			mnuMoveDown.Visible = !bReadOnly;
			mnuMoveUp.Visible = !bReadOnly;
			tsAdd.Visible = !bReadOnly;
			tsCopy.Visible = !bReadOnly;
			tsDelete.Visible = !bReadOnly;
			tsRuleOrder.Visible = !bReadOnly;
			tsImport.Visible = !bReadOnly;

			// Rename the Edit command in the drop-down menu, context menu, and grid header when the control is in read-only mode
			btnEdit.Text = bReadOnly ? ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ReadOnlyCaptionOfView : ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.EditCaption;
			mnuEdit.Text = btnEdit.Text;

			// Read-only mode is also used when the brand lock fails, so the title switches to the
			// read-only caption then too.
			Text = bReadOnly ? ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.FormReadOnlyCaption : ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.CentralizedProductFilteringRulesTitle;
		}

		/// <summary>
		/// Enables or disables toolstrip items and context menu items based on inputs
		/// </summary>
		/// <param name="EnableAddButton">Enable add button</param>
		/// <param name="EnableEverythingElse">Enable all other menu items besides Add</param>
		private void EnableDisableMenuItems(bool EnableAddButton, bool EnableEverythingElse)
		{
			btnAdd.Enabled = EnableAddButton;

			//enable everything else
			btnEdit.Enabled = EnableEverythingElse;
			btnCopy.Enabled = EnableEverythingElse;
			btnDelete.Enabled = EnableEverythingElse;
			btnMoveDown.Enabled = EnableEverythingElse;
			btnMoveUp.Enabled = EnableEverythingElse;

			// Restore Order is disabled on every call. Only a move up or down enables it, once
			// there is an unsaved order to discard.
			btnRestoreOrder.Enabled = false;
			btnCheckErrors.Enabled = EnableEverythingElse;

			//context menu items
			mnuAdd.Enabled = EnableAddButton;
			mnuEdit.Enabled = EnableEverythingElse;
			mnuCopy.Enabled = EnableEverythingElse;
			mnuDelete.Enabled = EnableEverythingElse;
			mnuMoveUp.Enabled = EnableEverythingElse;
			mnuMoveDown.Enabled = EnableEverythingElse;
			mnuExportSelectGroupsToolStripMenuItem.Enabled = EnableEverythingElse;

			//enable if a brand is selected
			if (cboBrand.SelectedItem != null) {
				// Import needs only a selected brand, not any existing rules.
				mnuImportSelectGroupsToolStripMenuItem.Enabled = true;
			} else {
				mnuImportSelectGroupsToolStripMenuItem.Enabled = false;
			}
		}
		#endregion

		#region Rule Grid
		/// <summary>
		/// Sets up the rule attribute grid properties
		/// </summary>
		private void BuildRuleGrid()
		{
			grdRules.DefaultCol.AllowGrouping = false;
			grdRules.DefaultCol.AllowMoving = true;
			grdRules.DefaultCol.AllowSizing = true;
			grdRules.DefaultCol.ColHdrStyle.TextAlign = iGContentAlignment.MiddleCenter;
			grdRules.DefaultCol.CellStyle.SingleClickEdit = iGBool.False;
			grdRules.DefaultCol.CellStyle.EmptyStringAs = iGEmptyStringAs.Null;
			m_oRuleRowPattern = grdRules.DefaultRow.Clone();
			m_oRuleRowPattern.CellStyle = new iGCellStyle();
			m_oRuleRowPattern.CellStyle.TextFormatFlags = iGStringFormatFlags.WordWrap;
			m_oRuleRowPattern.CellStyle.BackColor = Color.White;
			m_oRuleRowPattern.Level = 0;

			//top part of status grid
			grdRules.Cols.AddRange(4);

			int i = 0; // index for making new cols

			// The ID column is the tree column and the only frozen column, so it stays visible and
			// cannot be moved.
			grdRules.TreeCol = grdRules.Cols[i];
			grdRules.Cols[i].Key = COLKEY_ID;
			grdRules.Header.Cells[ 0, i ].Value = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ID;
			grdRules.Cols[i].CellStyle.ValueType = typeof(string);
			grdRules.Cols[i].Width = 40;
			grdRules.Cols[i].MinWidth = 30;
			grdRules.Cols[i].MaxWidth = iMaxWidth_ID;
			grdRules.Cols[i].AllowMoving = false;
			grdRules.FrozenArea.ColCount = 1;
			grdRules.FrozenArea.ColsEdge.Width = 2;
			grdRules.Cols[i].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
			i++;

			grdRules.Cols[i].Key = COLKEY_ORDER;
			grdRules.Header.Cells[0, i].Value = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.CPFRuleOrder;
			grdRules.Cols[i].CellStyle.ValueType = typeof(string);
			grdRules.Cols[i].Width = 60;
			grdRules.Cols[i].MinWidth = 50;
			grdRules.Cols[i].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
			i++;

			grdRules.Cols[i].Key = COLKEY_TARGETACTION;
			grdRules.Header.Cells[ 0, i ].Value = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.TargetAction;
			grdRules.Cols[i].CellStyle.ValueType = typeof(string);
			grdRules.Cols[i].Width = 530;
			grdRules.Cols[i].MinWidth = 100;
			grdRules.Cols[i].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
			i++;

			grdRules.Cols[i].Key = COLKEY_CONDITION;
			grdRules.Header.Cells[0, i].Value = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.Condition;
			grdRules.Cols[i].CellStyle.ValueType = typeof(string);
			grdRules.Cols[i].Width = 370;
			grdRules.Cols[i].MinWidth = 100;
			grdRules.Cols[i].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
			i++;
		}

		/// <summary>
		/// Loads all Brands into the dropdown
		/// </summary>
		private void LoadBrands()
		{
			//remove unreleased brands
			CPBrandList oBrands = m_oAppObject.RemoteDataAccessSQL.GetCPBrands(true);

			// get brands the user is authorized to access
			List<int> authorizedBrands = m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, m_oAppObject.User.UserID, null, true);

			oBrands.SortByDisplayName();

			// fill up the brand comboBox with CPBrand objects
			foreach (CPBrand oBrand in oBrands) {
				// A null list of allowed brands means no restriction.
				if (authorizedBrands == null || authorizedBrands.Contains(oBrand.BrandID))
					cboBrand.Items.Add(oBrand);
			}
			m_lstBrandsWithPKReleased = m_oAppObject.RemoteDataAccessSQL.GetBrandIDs();
		}
		#endregion

		#region Rule Logic and Grid Data Methods

		/// <summary>
		/// Generic method for creating add/edit the rule attribute rows
		/// </summary>
		/// <param name="Rule">Rule attribute to add or edit</param>
		/// <param name="Row">grid row to edit blank for add new row</param>
		private void AddEditRuleRow(CentralizedProductFilterRuleForAdmin Rule, iGRow Row)
		{
			//save into row pattern for correct color formatting on # rows
			iGRowPattern pattern = m_oRuleRowPattern;
			// The shared row pattern is reset to white with word wrap before each add.
			// btnCheckErrors replaces this field with a row's pattern and may leave it orange.
			pattern.CellStyle = new iGCellStyle();
			pattern.CellStyle.BackColor = System.Drawing.Color.White;
			pattern.CellStyle.TextFormatFlags = iGStringFormatFlags.WordWrap;

			//if row is null, this is an add otherwise it's an edit
			if (Row == null)
				Row = grdRules.Rows.Add(m_oRuleRowPattern);

			//store rule attribute
			Row.Tag = Rule;

			//update display values
			Row.Cells[COLKEY_ID].Value = Rule.RuleID.ToString();
			Row.Cells[COLKEY_ORDER].Value = Rule.RuleOrder.ToString();
			var sCR = Environment.NewLine + Environment.NewLine;
			// Blank lines above and below the description pad the row. AutoHeight then sizes the
			// row to the wrapped text.
			Row.Cells[COLKEY_TARGETACTION].Value = Environment.NewLine + Rule.TargetActionDescription + sCR;
			Row.Cells[COLKEY_TARGETACTION].TextAlign = iGContentAlignment.MiddleLeft;
			Row.Cells[COLKEY_CONDITION].Value = Environment.NewLine + Rule.ConditionDescription + sCR;
			Row.Cells[COLKEY_CONDITION].TextAlign = iGContentAlignment.MiddleLeft;

			//requried to make full height
			Row.AutoHeight();
		}

		/// <summary>
		/// Reload rules list in to grid.
		/// Called after editing a row to reload the grid to push back readonly rows to their original position on the list as well as load all rules for the first time
		/// </summary>
		/// <param name="oRuleList">Original List to force reload otherwise queries for a new list</param>
		private void ReloadRules(List<CentralizedProductFilterRuleForAdmin> oRuleList)
		{
			CPBrand oBrand = (CPBrand) cboBrand.SelectedItem;
			if (oRuleList == null) {
				oRuleList = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRulesForBrand(oBrand.BrandID);
			}

			if (oRuleList.Count > 0) {
				// assign newly created rule order values if there are more than 1 rule with rule order 0
				if (oRuleList.Count(rule => rule.RuleOrder == 0) > 1) {
					// create starting values for the rule order
					int startOrderVal = 0;

					// get the max order value
					startOrderVal = oRuleList.Max(rule => rule.RuleOrder);

					// increment by one
					startOrderVal += 1;

					// assign the rule order values
					InitializeRuleOrder(oRuleList, startOrderVal);

					// reload the list
					oRuleList = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRulesForBrand(oBrand.BrandID);
				}
			}

			grdRules.Rows.Clear();

			foreach (CentralizedProductFilterRuleForAdmin oRule in oRuleList) {
				AddEditRuleRow(oRule, null);
			}
		}

		/// <summary>
		/// Swaps rows
		/// </summary>
		/// <param name="RowToMove">Row to move up or down</param>
		/// <param name="TargetRow">Target row that RowToMove will be swapped with</param>
		private void MoveRules(int RowToMove, int TargetRow)
		{
			//swap in grid
			CentralizedProductFilterRuleForAdmin oRuleDown = (CentralizedProductFilterRuleForAdmin) grdRules.Rows[RowToMove].Tag;
			CentralizedProductFilterRuleForAdmin oRuleUp = (CentralizedProductFilterRuleForAdmin) grdRules.Rows[TargetRow].Tag;

			int iOldUpVal = oRuleDown.RuleOrder;
			oRuleDown.RuleOrder = oRuleUp.RuleOrder;
			oRuleUp.RuleOrder = iOldUpVal;

			AddEditRuleRow(oRuleDown, grdRules.Rows[TargetRow]);
			AddEditRuleRow(oRuleUp, grdRules.Rows[RowToMove]);
			grdRules.Rows[TargetRow].Selected = true;
		}

		/// <summary>
		/// Inits the rule order values to the "next" values. Should be used when importing rules and if rules are all 0.
		/// </summary>
		/// <param name="oRuleList">Rules to number</param>
		/// <param name="StartOrderNo">Starting order number</param>
		private void InitializeRuleOrder(List<CentralizedProductFilterRuleForAdmin> oRuleList, int StartOrderNo)
		{
			int iBrandID = ((CPBrand)cboBrand.SelectedItem).BrandID;
			int iCounter = StartOrderNo;

			foreach (CentralizedProductFilterRuleForAdmin oRule in oRuleList) {
				if (oRule.RuleOrder == 0) {
					oRule.RuleOrder = iCounter;
					m_oAppObject.RemoteDataAccessSQL.UpdateCentralizedProductFilterRuleOrder(oRule.RuleID, oRule.RuleOrder);
					iCounter++;
				}
			}
		}
		#endregion

		#region Grid and Menu events
		/// <summary>
		/// Attempts to process a lock on the current brand and displays a message if it cannot be locked
		/// </summary>
		/// <returns>True if the brand was locked successfully, false if lock could not be obtained</returns>
		private bool ProcessLock()
		{
			if (m_Lock != null) //unlock previously selected brand
			{
				// The previous brand's lock must be released first. If that fails, the new brand
				// is not locked and the old lock stays in m_Lock.
				if (m_Lock.ProcessUnLock(m_oAppObject.RemoteDataAccessSQL)) {
					m_Lock = null;
				} else {
					return false;
				}
			}

			int iBrandID = ((CPBrand)cboBrand.SelectedItem).BrandID;
			m_Lock = LockHelper.CreateBrandCentralizedProductFilterRuleLock(iBrandID, m_oAppObject.User.UserID, m_oAppObject.User.UserName);

			if (!m_Lock.ProcessLock(m_oAppObject.RemoteDataAccessSQL)) {
				// A failed lock leaves m_Lock null, so closing the form does not try to release a
				// lock this page never held.
				m_Lock = null;
				return false;
			}

			return true;
		}
		/// <summary>
		/// Occurs when user clicks on a brand. Loads rules, clears attribute grid, and sets lock
		/// </summary>
		private void cboBrand_SelectedIndexChanged(object sender, EventArgs e)
		{
			// if there were changes to the rule order, push them to the database before switching brands
			if (m_Dirty && grdRules.Rows.Count > 0) {
				// SelectedIndexChanged fires after the selection has changed, so the grid still
				// holds the previous brand's rules. Every row's order is written back before
				// ReloadRules replaces them.
				foreach (iGRow oRow in grdRules.Rows) {
					CentralizedProductFilterRuleForAdmin oRule = (CentralizedProductFilterRuleForAdmin)oRow.Tag;

					m_oAppObject.RemoteDataAccessSQL.UpdateCentralizedProductFilterRuleOrder(oRule.RuleID, oRule.RuleOrder);
				}
			}

			m_bIsLocked = false;

			if (cboBrand.SelectedItem != null && cboBrand.SelectedItem is CPBrand) {
				//remove warning message
				if (cboBrand.Items[0] is string) {
					// Items[0] is the placeholder text added by InitializeComponent. It is removed
					// once a real brand is chosen, so it cannot be picked again.
					cboBrand.Items.RemoveAt(0);
				}

				// Brands missing from the list fetched by GetBrandIDs in LoadBrands get an error
				// and an empty, disabled grid.
				if (m_lstBrandsWithPKReleased.Contains(((CPBrand)cboBrand.SelectedItem).BrandID)) {
					//load all rules for brand
					ReloadRules(null);

					//set mode based on permissions
					if (!m_bReadOnly) {
						// A failed lock puts the page in the same read-only mode as view-only
						// rights. This includes a failed release of the previous brand's lock.
						// m_bIsLocked is also passed to the edit form as read-only.
						m_bIsLocked = !ProcessLock();
						EnableReadOnlyMode(m_bIsLocked);
						EnableDisableMenuItems(!m_bIsLocked, grdRules.Rows.Count > 0);
					}
						//Force Read-Only.
					else {
						EnableReadOnlyMode(true);
						EnableDisableMenuItems(false, grdRules.Rows.Count > 0);
					}
				} else {
					MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.SelectedBrandDoesNotHaveAPKAvailable, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);

					EnableDisableMenuItems(false, false);
					grdRules.Rows.Clear();
				}

				m_iBrandID = ((CPBrand) cboBrand.SelectedItem).BrandID;
			}
				//clear the grid
			else {
				grdRules.Rows.Clear();
			}
		}

		/// <summary>
		/// Occurs when Add toolbar button is clicked
		/// </summary>
		private void btnAdd_Click(object sender, EventArgs e)
		{
			if (cboBrand.SelectedItem != null) {
				int iBrandID = ((CPBrand) cboBrand.SelectedItem).BrandID;

				this.Cursor = Cursors.WaitCursor;

				//pop window
				FormCentralizedProductFilterRuleEdit oCFSS = new FormCentralizedProductFilterRuleEdit(m_oAppObject, Icon, iBrandID, -1, -1, false, false , m_bReadOnly , m_sOverridePath);

				this.Cursor = Cursors.Default;

				//reload all rules, set link data and select last row.
				if (oCFSS.ShowDialog(this) == DialogResult.OK) {
					// The new rule is appended as the last row and selected.
					AddEditRuleRow(oCFSS.RuleForAdmin, null);
					iGRow oRow = grdRules.Rows[grdRules.Rows.Count - 1];
					oRow.Selected = true;
					grdRules.SetCurCell(oRow.Index, COLKEY_ID);

					//initial add enable rest of menu items
					if (grdRules.Rows.Count == 1) {
						EnableDisableMenuItems(true, true);
					}
				}
			}
		}

		/// <summary>
		/// Called when Copy Toolbar button is clicked
		/// </summary>
		private void btnCopy_Click(object sender, System.EventArgs e)
		{
			if (grdRules.SelectedRows.Count > 0) {
				this.Cursor = Cursors.WaitCursor;

				int iBrandID = ((CPBrand) cboBrand.SelectedItem).BrandID;

				//get rule attribute
				CentralizedProductFilterRuleForAdmin oSelectedRule = (CentralizedProductFilterRuleForAdmin) grdRules.SelectedRows[0].Tag;

				//get list of configs linked to bind list across processes
				List<CentralizedProductFilterRuleForAdmin> oRuleList = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRulesForBrand(iBrandID);

				//check if exists
				CentralizedProductFilterRuleForAdmin oExists = oRuleList.Find(match => match.RuleID == oSelectedRule.RuleID);

				//warn if it was deleted
				if (oExists == null) {
					MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.RuleHasBeenDeleted, this.Text, MessageBoxButtons.OK);
					ReloadRules(oRuleList);
					this.Cursor = Cursors.Default;
					return;
				} else {
					oSelectedRule = oExists; //reset to exists version
				}

				//pop up window
				FormCentralizedProductFilterRuleEdit oEdit = new FormCentralizedProductFilterRuleEdit(m_oAppObject, Icon, iBrandID, oSelectedRule.RuleID, oSelectedRule.ClientHierarchyID, oSelectedRule.AllClients, true, m_bReadOnly, m_sOverridePath);

				this.Cursor = Cursors.Default;

				//reload grid, set link data to new row, select last row for edit
				if (oEdit.ShowDialog(this) == DialogResult.OK) {
					// The copy is added as a new row at the bottom; the source row is left as it
					// was.
					AddEditRuleRow(oEdit.RuleForAdmin, null);

					iGRow oRow = grdRules.Rows[grdRules.Rows.Count - 1];
					oRow.Selected = true;
					grdRules.SetCurCell(oRow.Index, COLKEY_ID);
				}
			}
		}

		/// <summary>
		/// Called when Edit Toolbar Button is clicked
		/// </summary>
		private void btnEdit_Click(object sender, System.EventArgs e)
		{
			if (cboBrand.SelectedItem != null && grdRules.SelectedRows.Count > 0) {
				this.Cursor = Cursors.WaitCursor;

				// The editor opens read-only when the user has view rights only or the brand lock
				// could not be obtained.
				int iBrandID = ((CPBrand) cboBrand.SelectedItem).BrandID;

				//get rule attribute
				CentralizedProductFilterRuleForAdmin oSelectedRule = (CentralizedProductFilterRuleForAdmin) grdRules.SelectedRows[0].Tag;

				//get list of configs linked to bind list across processes
				List<CentralizedProductFilterRuleForAdmin> oRuleList = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRulesForBrand(iBrandID);

				//check if exists
				CentralizedProductFilterRuleForAdmin oExists = oRuleList.Find(match => match.RuleID == oSelectedRule.RuleID);

				//warn if it was deleted
				if (oExists == null) {
					// This is the same deleted-rule check as in Copy.
					MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.RuleHasBeenDeleted, this.Text, MessageBoxButtons.OK);
					ReloadRules(oRuleList);
					this.Cursor = Cursors.Default;
					return;
				} else {
					oSelectedRule = oExists; //reset to exists version
				}

				//pop up window
				FormCentralizedProductFilterRuleEdit oEdit = new FormCentralizedProductFilterRuleEdit(m_oAppObject, Icon, iBrandID, oSelectedRule.RuleID, oSelectedRule.ClientHierarchyID, oSelectedRule.AllClients, false, m_bReadOnly || m_bIsLocked, m_sOverridePath);

				this.Cursor = Cursors.Default;

				//reload grid, and set new edited attribute
				if (oEdit.ShowDialog(this) == DialogResult.OK) {
					// The edited row is rewritten in place at its current position.
					AddEditRuleRow(oEdit.RuleForAdmin, grdRules.SelectedRows[0]);
				}
			}
		}

		/// <summary>
		/// Called when user confirms deletion of a rule attribute after clicking the delete toolbar button
		/// </summary>
		private void btnDelete_Click(object sender, EventArgs e)
		{
			if (grdRules.SelectedRows.Count > 0) {
				if (MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.AreYouSureYouWantToDeleteTheSelectedRule, this.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) == DialogResult.OK) {
					this.Cursor = Cursors.WaitCursor;

					//get data
					CentralizedProductFilterRuleForAdmin oRule = (CentralizedProductFilterRuleForAdmin) grdRules.SelectedRows[0].Tag;

					//delete from db
					m_oAppObject.RemoteDataAccessSQL.DeleteCentralizedProductFilterRule(oRule.RuleID);

					//delete from grid
					int index = grdRules.SelectedRows[0].Index;
					// The rule is removed from the database before the grid row. The remaining
					// rules keep their RuleOrder values, so order numbers can have gaps.
					grdRules.Rows.RemoveAt(index);

					this.Cursor = Cursors.Default;
				}
			}
		}

		/// <summary>
		/// Double-click event opens the selected rule for editing
		/// </summary>
		private void grdRules_CellDoubleClick(object sender, iGCellDoubleClickEventArgs e)
		{
			btnEdit_Click(sender, e);
		}

		/// <summary>
		/// Called from Restore Order Toolbar Button. Restores order on grid from DB
		/// </summary>
		private void btnRestoreOrder_Click(object sender, EventArgs e)
		{
			ReloadRules(null);
			m_Dirty = false;
		}

		/// <summary>
		/// Called from clicking MoveUp toolbar button or right-click context menu move up item
		/// </summary>
		private void btnMoveUp_Click(object sender, EventArgs e)
		{
			//make sure only 1 row is selected
			if (grdRules.SelectedRows.Count != 1) {
				MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.RuleOrderMoveUpError, this.Text);
				return;
			}

			//commit so that cell being editted does not lose focus and not commit value
			grdRules.CommitEditCurCell();

			//swap rows
			int iRowIndex = grdRules.SelectedRows[0].Index;
			// Example: selected row 3 targets row 2. Row 0 gives -1, which is refused below.
			int iNewIndex = iRowIndex - 1;

			//make sure selected row is not first
			if (iNewIndex < 0) {
				MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.RuleOrderMoveFirstError, this.Text);
				return;
			}

			MoveRules(iRowIndex,iNewIndex);
			// The swap is held in memory only. m_Dirty makes a brand change or form closing write
			// every row's order.
			m_Dirty = true;
			btnRestoreOrder.Enabled = true;
		}

		/// <summary>
		/// Called from clicking MoveDown toolbar button or right-click context menu move down item
		/// </summary>
		private void btnMoveDown_Click(object sender, EventArgs e)
		{
			//make sure only 1 row is selected
			if (grdRules.SelectedRows.Count != 1) {
				MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.RuleOrderMoveDownError, this.Text);
				return;
			}

			//commit so that cell being editted does not lose focus and not commit value
			grdRules.CommitEditCurCell();

			//swap rows
			int iRowIndex = grdRules.SelectedRows[0].Index;
			// Example: with 5 rows the last index is 4, so a target of 5 is refused below.
			int iNewIndex = iRowIndex + 1;

			//make sure selected row is not last
			if (iNewIndex > grdRules.Rows.Count - 1) {
				MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.RuleOrderMoveLastError, this.Text);
				return;
			}

			MoveRules(iRowIndex, iNewIndex);
			m_Dirty = true;
			btnRestoreOrder.Enabled = true;
		}

		/// <summary>
		/// Called when the parent form closes it or  by the config editor calls FormClosing
		/// </summary>
		public void FormCentralizedProductFilterRules_FormClosing(Object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// if the rule order has changed, save it
			if (m_Dirty){
				// This is public so the hosting form can forward its FormClosing. Every row's
				// order is written, not only the moved ones, and the brand lock is released
				// afterwards.
				int iBrandID = ((CPBrand)cboBrand.SelectedItem).BrandID;
				foreach (iGRow oRow in grdRules.Rows){
					CentralizedProductFilterRuleForAdmin oRule = (CentralizedProductFilterRuleForAdmin)oRow.Tag;

					m_oAppObject.RemoteDataAccessSQL.UpdateCentralizedProductFilterRuleOrder(oRule.RuleID, oRule.RuleOrder);
				}
			}

			//unlock current brand
			if (m_Lock != null)
				m_Lock.ProcessUnLock(m_oAppObject.RemoteDataAccessSQL);
		}

		#endregion

		#region Output Button

		private void btnStoreView_Click(object sender, System.EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;

			FormCentralizedFilteringRulesStoreView oFormCFSSV = new FormCentralizedFilteringRulesStoreView(m_oAppObject, Icon);

			this.Cursor = Cursors.Default;

			oFormCFSSV.Show(this);
		}

		#endregion

		#region Import Export

		/// <summary>
		/// Generates an export file.  Allows user to select location via save file dialog.
		/// Outputs all centralized product filter rules loaded.
		/// </summary>
		private void ExportSelectGroupsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			string sPath = null;
			CPBrand oBrand = (CPBrand) cboBrand.SelectedItem;

			if (oBrand == null) { 
					return; 
			}

			//get file from saveFileDialog
			using (SaveFileDialog oSaveFileDialog = new SaveFileDialog()) {
				oSaveFileDialog.AddExtension = true;
				oSaveFileDialog.AutoUpgradeEnabled = true;
				oSaveFileDialog.CheckPathExists = true;
				oSaveFileDialog.DefaultExt = ".xml";
				oSaveFileDialog.FileName = String.Format(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.DefaultClientRulesExportFile, oBrand.DisplayName);
				oSaveFileDialog.Filter = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.XMLFilesFilter + "|*.xml" + "|" + ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.AllFilesFilter + "|*.*";
				oSaveFileDialog.OverwritePrompt = true;
				oSaveFileDialog.RestoreDirectory = true;
				oSaveFileDialog.ValidateNames = true;

				if (oSaveFileDialog.ShowDialog(this) == DialogResult.OK) {
					sPath = oSaveFileDialog.FileName;
				}
			}

			//if they hit cancel, just stop here
			if (String.IsNullOrEmpty(sPath)) { 
					return; 
			}

			try {
				List<CentralizedProductFilterRuleForAdmin> oRuleList = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRulesForBrand(oBrand.BrandID);
				//output file using bin to xml building

				var oXML = new XDocument();
				// Output shape: a Brand root with Name, BackendName and ID attributes, holding a
				// Rules element with one Rule element per rule. Import reads the same names.
				oXML.Add(new XElement(m_sBrand,
						new XAttribute(m_sName, oBrand.DisplayName),
						new XAttribute(m_sBackendName, oBrand.PKVendorBackendName), 
						new XAttribute(m_sID, oBrand.BrandID),
						new XElement(m_sRules)
						)
					);

				foreach (CentralizedProductFilterRuleForAdmin oRuleAtt in oRuleList) {

					// The admin list holds only summary fields, so each full rule is loaded for
					// serialization.
					CentralizedProductFilterRule oRule = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRule(oRuleAtt.RuleID, oRuleAtt.AllClients);

					StringBuilder stbldr = new StringBuilder();
					XmlWriter oWriter = XmlWriter.Create(stbldr, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
					
					oRule.GetSerialization(oWriter);
					// Flush and Close push buffered output into the StringBuilder. Reading it
					// earlier could give incomplete XML.
					oWriter.Flush();
					oWriter.Close();
					
					var rulexml = XDocument.Parse(stbldr.ToString());
					// Element(m_sRule) expects GetSerialization to write a Rule root element. The
					// descriptions and ClientHierarchyID are added here because import reads them
					// from the rule node.
					rulexml.Element(m_sRule).Add(new XElement(m_sTargetActionDescription, oRuleAtt.TargetActionDescription));
					rulexml.Element(m_sRule).Add(new XElement(m_sConditionDescription, oRuleAtt.ConditionDescription));
					rulexml.Element(m_sRule).Add(new XElement(m_sClientHierarchyID, oRuleAtt.ClientHierarchyID.ToString()));
					// Elements() of the parsed document is the Rule root itself, so the whole rule
					// element is copied under Rules.
					oXML.Element(m_sBrand).Element(m_sRules).Add(rulexml.Elements());
				}

				oXML.Save(sPath);
				MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ExportRulesSuccess, this.Text, MessageBoxButtons.OK);
			} catch (Exception ex) {
				// The failure message is shown before the exception is passed on.
				MessageBox.Show(this, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ExportRulesFailure, this.Text, MessageBoxButtons.OK);
				throw ex; //error should be logged in main exception handler
			}
		}

		/// <summary>
		/// Imports user exported file. Open file dialog lets the user find the file and import.
		/// </summary>
		private void ImportSelectGroupsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			var sPath = default(string);

			//get file with open file dialog
			using (OpenFileDialog oOpenDialog = new OpenFileDialog()) {
				oOpenDialog.AddExtension = true;
				oOpenDialog.AutoUpgradeEnabled = true;
				oOpenDialog.CheckFileExists = true;
				oOpenDialog.DefaultExt = ".xml";
				oOpenDialog.Filter = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.XMLFilesFilter + "|*.xml" + "|" + ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.AllFilesFilter + "|*.*";
				oOpenDialog.Multiselect = false;
				oOpenDialog.RestoreDirectory = true;

				if (oOpenDialog.ShowDialog(this) == DialogResult.OK) {
					sPath = oOpenDialog.FileName;
				}
			}

			//if they hit cancel, just stop here
			if (String.IsNullOrEmpty(sPath)) { 
					return; 
			}

			//import xml
			try {
				int iImportFileBrandID = 0;

				//Load exported XML
				var oDoc = new XmlDocument();
				// A null resolver keeps XmlDocument from fetching external resources, such as a
				// DTD named in the file.
				oDoc.XmlResolver = null;
				oDoc.Load(sPath);

				XmlElement oRoot = oDoc.DocumentElement;

				if ((oRoot != null) && oRoot.Name == m_sBrand) {
					// A missing or non-numeric value leaves iImportFileBrandID at 0.
					int.TryParse(oRoot.Attributes[m_sID].Value, out iImportFileBrandID);
				} else {
					throw new InvalidImportDataException(m_sBrand);
				}

				//if they selected the right brand, delete all their brand rules first and then import XML
				CPBrand oSelectedBrand = (CPBrand)cboBrand.SelectedItem;

				// A file matches the selected brand by BackendName, ignoring case. The ID
				// attribute is not compared.
				if (oSelectedBrand.PKVendorBackendName.Equals(oRoot.Attributes[m_sBackendName].Value, StringComparison.InvariantCultureIgnoreCase)) {
					//check every rule node before any existing rule is deleted
					foreach (XmlNode oCheckNode in oRoot.SelectSingleNode(m_sRules).ChildNodes) {
						CentralizedProductFilterRule oCheckRule = new CentralizedProductFilterRule();
						oCheckRule.LoadSerialization(oCheckNode);
						if (oCheckRule.ActionType == CentralizedProductFilteringActions.none) {
							throw new InvalidImportDataException(m_sActionType);
						}
						if (oCheckRule.TargetType == LinkedObjectsForProductGroups.None) {
							throw new InvalidImportDataException(m_sTargetType);
						}
						if (oCheckNode.SelectSingleNode(m_sTargetActionDescription) == null) {
							throw new InvalidImportDataException(m_sTargetActionDescription);
						}
						if (oCheckNode.SelectSingleNode(m_sConditionDescription) == null) {
							throw new InvalidImportDataException(m_sConditionDescription);
						}
					}
					//prompt user 
					if (grdRules.Rows.Count > 0) {
						// Choosing No returns before any rule is deleted. With an empty grid there
						// is nothing to confirm or delete.
						var eResult = MessageBox.Show(this, String.Format(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ImportRulesWarning, oRoot.Attributes[m_sName].Value), this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);

						if (eResult.Equals(DialogResult.No)) {
							return;
						}

						//remove all existing rules for brand
						foreach (iGRow oRow in grdRules.Rows) {
							// Only the rules currently shown in the grid are deleted.
							CentralizedProductFilterRuleForAdmin oRemoveRule = (CentralizedProductFilterRuleForAdmin) oRow.Tag;
							m_oAppObject.RemoteDataAccessSQL.DeleteCentralizedProductFilterRule(oRemoveRule.RuleID);
						}
					}
				}
					//wrong brand
				else {
					MessageBox.Show(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ImportRulesError, this.Text, MessageBoxButtons.OK);
					return;
				}

				//parse rules
				foreach (XmlNode oRuleNode in oRoot.SelectSingleNode(m_sRules).ChildNodes) {
					// ClientHierarchyID and RuleOrder are optional in the file. They default to 0
					// when absent or unparsable.
					int iClientHierarchyID = 0;
					int iRuleOrder = 0;

					if (oRuleNode.SelectSingleNode(m_sClientHierarchyID) != null) {
						int.TryParse(oRuleNode.SelectSingleNode(m_sClientHierarchyID).InnerText, out iClientHierarchyID);
					}

					if (oRuleNode.SelectSingleNode(m_sRuleOrder) != null) {
						int.TryParse(oRuleNode.SelectSingleNode(m_sRuleOrder).InnerText, out iRuleOrder);
					}

					CentralizedProductFilterRule oImportRule = new CentralizedProductFilterRule();
					oImportRule.LoadSerialization(oRuleNode);
					// The exported RuleID is discarded; both rule objects carry -1 into the save.
					oImportRule.RuleID = -1;

					// Every rule node was checked above, before the existing rules were deleted,
					// for its action, target and both descriptions.
					CentralizedProductFilterRuleForAdmin oImportAttrRule = new CentralizedProductFilterRuleForAdmin() {
						RuleID = -1,
						RuleOrder = iRuleOrder,
						TargetActionDescription = oRuleNode.SelectSingleNode(m_sTargetActionDescription).InnerText,
						ConditionDescription = oRuleNode.SelectSingleNode(m_sConditionDescription).InnerText,
						ClientHierarchyID = iClientHierarchyID,
						AllClients = oImportRule.AllClients,
						EffectiveDate = oImportRule.EffectiveDate,
						EndDate = oImportRule.EndDate
					};

					//save new rule
					m_oAppObject.RemoteDataAccessSQL.SaveCentralizedProductFilterRule(oImportRule, oImportAttrRule, oSelectedBrand.BrandID, out iRuleOrder);
					// The grid is rebuilt from the database after each saved rule, so the
					// zero-order renumbering in ReloadRules can run partway through the import.
					ReloadRules(null);
					EnableDisableMenuItems(true, grdRules.Rows.Count > 0);
				}
			} catch (InvalidImportDataException oEx) {
				MessageBox.Show(this, String.Format(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.InvalidImportData, oEx.Field), this.Text, MessageBoxButtons.OK);
			}
		}
		#endregion
			#region CheckErrors
		/// <summary>
		/// Send out requests to get lists of questions and answers and compare them against the rules and flag any rules that aren't valid
		/// </summary>		
		private void btnCheckErrors_Click(object sender, EventArgs e)
		{
			// Client and client grouping lists are fetched fresh on every check. They are kept in
			// fields for ValidateClientAndClientGrouping.
			int iBrandID = ((CPBrand) cboBrand.SelectedItem).BrandID;
			//in case clients get changed, we don't want to keep looping through to determine if bad, we should just call call it again. on next call.
			m_oAllClients = GetAllClients();
			m_oAllClientGroupings = m_oAppObject.RemoteDataAccessSQL.GetAllClientGroupings();
			
			
			
			//STEP 1: FIND ALL THE RULES
			var oBadRules = ValidateRules(m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRuleSetForBrand(iBrandID), iBrandID);

			if (oBadRules != null && oBadRules.Count > 0) {
				//STEP 2: FLAG ALL THOSE NON-COMPLIANT RULES (highlighted in orange)
				foreach(iGRow Row in grdRules.Rows) {
					// Each row gets a new cell style, so flags from a previous check are replaced
					// rather than combined. m_oRuleRowPattern ends up holding the last row's
					// pattern, which is why AddEditRuleRow resets its style before adding.
					m_oRuleRowPattern = Row.Pattern;
				
					// The rule ID is read back from the ID column text and matched to the failing
					// rules.
					if(oBadRules.Exists(x => x.RuleID == Convert.ToInt32(Row.Cells[COLKEY_ID].Value))) {
						m_oRuleRowPattern.CellStyle = new iGCellStyle();
						m_oRuleRowPattern.CellStyle.BackColor = System.Drawing.Color.Orange;			
						m_oRuleRowPattern.CellStyle.TextFormatFlags = iGStringFormatFlags.WordWrap;
					} else {
						m_oRuleRowPattern.CellStyle = new iGCellStyle();
						m_oRuleRowPattern.CellStyle.BackColor = System.Drawing.Color.White;						
						m_oRuleRowPattern.CellStyle.TextFormatFlags = iGStringFormatFlags.WordWrap;						
					}
					Row.Pattern = m_oRuleRowPattern;
				}
			
			} else {
				// Reached when no rule fails. Existing row colours are not touched.
				MessageBox.Show(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.CheckError, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.CPFR);
			}
		
		}
		/// <summary>
		/// Checks the rule against all the linked questions and answers on the config, and all the linked clients and on the BC.
		/// Returns a list of rule attributes that aren't compliant with the configuration
		/// </summary>
		private List<CentralizedProductFilterRule> ValidateRules(CentralizedProductFilterRuleSet oRuleList, int iBrandID)
		{
					
			ConfiguratorStruct oConfigStruct = null;
			bool bIsAnswerLevel = false;
			
			/* we get the configurator here. Make sure that when saving we save the config set as default. 
			* we will load the default config rules only. 
			*/ 
				
			foreach (ConfiguratorStruct confStruct in m_oAppObject.RemoteDataAccessSQL.GetAllConfigurators()) {
				// The first configurator with ConfiguratorType 0 is used.
				if (confStruct.ConfiguratorType == 0) {
					oConfigStruct = confStruct;
					break;
				}
			}	

		  // When none matches, m_oCNP keeps whatever an earlier check assigned to it.
		  if(oConfigStruct != null) {
			 m_oCNP = new CallConfigurator(oConfigStruct, m_oAppObject, null, null);
			 m_oCNP.DataAccessMode = WeltaRia.ConfiguratorDataAccessModes.WCFLocking;
			 m_oCNP.RespectBrandVersionFilteringRule = false;
			 m_oCNP.CenterPointOverridePath = m_sOverridePath;
			}

			List<CentralizedProductFilterRule> oErrorRuleList = new List<CentralizedProductFilterRule>();

			//get the lists for this brand
			NameGuidValueList oLevel1List = null;
			Guid? oQuestionGroupID = null;
			Guid? oWindowQuestionGroupID = null;
			Guid? oWrappingQuestionGroupID = null;
			Guid? oAnswersQuestionGuid = null;
			int? oAnswersQuestionInt = null;

			//Cache all question and answer values
			Dictionary<LinkedObjectsForProductGroups, NameGuidValueList> dictGuidsByLinkType = new Dictionary<LinkedObjectsForProductGroups, NameGuidValueList>();
			// Lists are cached per link type for this run only. The key is the link type alone, so
			// the list fetched for one rule of a type serves the later rules of that type;
			// the window and wrapping question lists are dropped when the question group changes,
			// and the answer lists when the rule's question changes.
			// Null or empty results are not cached and are fetched again for the next rule.
			Dictionary<LinkedObjectsForProductGroups, NameIDList> dictIntsById = new Dictionary<LinkedObjectsForProductGroups, NameIDList>();

			foreach (CentralizedProductFilterRule oRule in oRuleList) {
				//Set defaults
				NameGuidValueList oQuestionList = null;
				NameGuidValueList oAnswerList = null;
				NameIDList oQuestionListInt = null;
				NameIDList oAnswerListInt = null;
				
				bool bIsValidRule = false;
				
				// Answer lists are fetched for one question, so they are cached for that question only
				if (oRule.ObjectIDGuid1 != oAnswersQuestionGuid || oRule.ObjectIDInt1 != oAnswersQuestionInt) {
					foreach (LinkedObjectsForProductGroups eAnswerType in new[] { LinkedObjectsForProductGroups.WindowAnswer, LinkedObjectsForProductGroups.WrappingAnswer,
						LinkedObjectsForProductGroups.WindowSetAnswer, LinkedObjectsForProductGroups.GrilleAppAnswer, LinkedObjectsForProductGroups.DimensionWidth, LinkedObjectsForProductGroups.WindowSetDimensionWidth }) {
						dictGuidsByLinkType.Remove(eAnswerType);
					}
					dictIntsById.Remove(LinkedObjectsForProductGroups.MuntinAnswer);
					oAnswersQuestionGuid = oRule.ObjectIDGuid1;
					oAnswersQuestionInt = oRule.ObjectIDInt1;
				}

				//Scope the ID (rather than call it each time for each case
				switch (oRule.TargetType) {
					case LinkedObjectsForProductGroups.WindowQuestion:
					case LinkedObjectsForProductGroups.WindowAnswer:
						oQuestionGroupID = m_oCNP.GetQuestionGroupForWindowQuestion(oRule.ObjectIDGuid1.Value, iBrandID);
						
						if (oQuestionGroupID != null) {
							// The window lists are cached for one question group at a time
							if (oQuestionGroupID != oWindowQuestionGroupID) {
								dictGuidsByLinkType.Remove(LinkedObjectsForProductGroups.WindowQuestion);
								dictGuidsByLinkType.Remove(LinkedObjectsForProductGroups.WindowAnswer);
								oWindowQuestionGroupID = oQuestionGroupID;
							}
							// Find associated Question or AnswerGroup list (cache it if too)
							oLevel1List = m_oCNP.GetWindowQuestionGroupsForBrand(iBrandID);

							bIsAnswerLevel = oRule.TargetType == LinkedObjectsForProductGroups.WindowAnswer;

							// The rule is checked only when the brand's group list holds this
							// group ID.
							if (oLevel1List is IEnumerable && oLevel1List.Cast<NameGuidValue>().Any(x => x.ID == oQuestionGroupID)) {

								// Find associated Questions list (cache it if there is one)
								if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowQuestion)) {
									oQuestionList = m_oCNP.GetWindowQuestionsForBrand(oQuestionGroupID.Value, iBrandID);
									if (oQuestionList != null && oQuestionList.Count > 0) {
										dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.WindowQuestion, oQuestionList);
									}
								}

								oQuestionList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowQuestion)
									? dictGuidsByLinkType[LinkedObjectsForProductGroups.WindowQuestion]
									: null;

								//If there is an Answer Level in the rule check for associated AnswerList (cache it as well)
								//CommonLibrary will remember nulls so if the AnswerGroupID doesn't exists it won't ccall the server again
								if (bIsAnswerLevel) {

									if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowAnswer)) {
										oAnswerList = m_oCNP.GetWindowAnswersForBrand(oRule.ObjectIDGuid1.Value, iBrandID);
										if (oAnswerList != null && oAnswerList.Count > 0) {
											dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.WindowAnswer, oAnswerList);
										}
									}

									oAnswerList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowAnswer) 
									?
										dictGuidsByLinkType[LinkedObjectsForProductGroups.WindowAnswer]
									: null;
								}

								//Validate Rule
								bIsValidRule = ValidateGuidRule(oRule, oQuestionList, oAnswerList, bIsAnswerLevel, iBrandID);
							}
						}
						break;
					case LinkedObjectsForProductGroups.WrappingQuestion:
					case LinkedObjectsForProductGroups.WrappingAnswer:
						oQuestionGroupID = m_oCNP.GetQuestionGroupForWrappingQuestion(oRule.ObjectIDGuid1.Value, iBrandID);

						// Find associated Question or AnswerGroup list (cache it if too)
						oLevel1List = m_oCNP.GetWrappingQuestionGroupsForBrand(iBrandID);

						bool bIsWrappingAnswerLevel = oRule.TargetType == LinkedObjectsForProductGroups.WrappingAnswer;

						if (oQuestionGroupID != null && oLevel1List is IEnumerable && oLevel1List.Cast<NameGuidValue>().Any(x => x.ID == oQuestionGroupID)) {
							// The wrapping question list is cached for one question group at a time
							if (oQuestionGroupID != oWrappingQuestionGroupID) {
								dictGuidsByLinkType.Remove(LinkedObjectsForProductGroups.WrappingQuestion);
								oWrappingQuestionGroupID = oQuestionGroupID;
							}
							// Find associated Questions list (cache it if there is one)
							if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WrappingQuestion)) {
								oQuestionList = m_oCNP.GetWrappingQuestionsForBrand(oQuestionGroupID.Value, iBrandID);
								if (oQuestionList != null && oQuestionList.Count > 0) {
									dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.WrappingQuestion, oQuestionList);
								}
							}
							oQuestionList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WrappingQuestion) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.WrappingQuestion] : null;

							//If there is an Answer Level in the rule check for associated AnswerList (cache it as well)
							//CommonLibrary will remember nulls so if the AnswerGroupID doesn't exists it won't ccall the server again
							if (bIsWrappingAnswerLevel) {
								if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WrappingAnswer)) {
									oAnswerList = m_oCNP.GetWrappingAnswersForBrand(oRule.ObjectIDGuid1.Value, iBrandID);
									if (oAnswerList != null && oAnswerList.Count > 0) {
										dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.WrappingAnswer, oAnswerList);
									}
								}
								oAnswerList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WrappingAnswer) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.WrappingAnswer] : null;
							}
						
							//Validate the Rule
							bIsValidRule = ValidateGuidRule(oRule, oQuestionList, oAnswerList, bIsWrappingAnswerLevel, iBrandID);
						}
						break;
					case LinkedObjectsForProductGroups.WindowsetQuestion:
					case LinkedObjectsForProductGroups.WindowSetAnswer:
						//There's only one level of question, so set it as such (cache it)

						bIsAnswerLevel = oRule.TargetType == LinkedObjectsForProductGroups.WindowSetAnswer;

						if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowsetQuestion)) {
							oQuestionList = m_oCNP.GetWindowsetQuestionsForBrand(iBrandID);
							if (oQuestionList != null && oQuestionList.Count > 0) {
								dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.WindowsetQuestion, oQuestionList);
							}
						}
						oQuestionList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowsetQuestion) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.WindowsetQuestion] : null;

						//If there is an Answer Level in the rule check for associated AnswerList (cache it as well)
						//CommonLibrary will remember nulls so if the AnswerGroupID doesn't exists it won't ccall the server again
						if (bIsAnswerLevel) {
							if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowSetAnswer)) {
								oAnswerList = m_oCNP.GetWindowsetAnswersForBrand(oRule.ObjectIDGuid1.Value, iBrandID);
								if (oAnswerList != null && oAnswerList.Count > 0) {
									dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.WindowSetAnswer, oAnswerList);
								}
							}
							oAnswerList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowSetAnswer) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.WindowSetAnswer] : null;
						}

						//Validate Rule
						bIsValidRule = ValidateGuidRule(oRule, oQuestionList, oAnswerList, bIsAnswerLevel, iBrandID);
						break;
					case LinkedObjectsForProductGroups.GrilleAppQuestion:
					case LinkedObjectsForProductGroups.GrilleAppAnswer:
						bIsAnswerLevel = oRule.TargetType == LinkedObjectsForProductGroups.GrilleAppAnswer;

						//There's only one level of question, so set it as such (cache it)
						if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.GrilleAppQuestion)) {
							oQuestionList = m_oCNP.GetGrilleAppQuestionsForBrand(iBrandID);
							if (oQuestionList != null && oQuestionList.Count > 0) {
								dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.GrilleAppQuestion, oQuestionList);
							}
						}
						oQuestionList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.GrilleAppQuestion) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.GrilleAppQuestion] : null;

						//If there is an Answer Level in the rule check for associated AnswerList (cache it as well)
						//CommonLibrary will remember nulls so if the AnswerGroupID doesn't exist it won't call the server again
						if (bIsAnswerLevel) {
							if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.GrilleAppAnswer)) {
								// Unlike the other cases, this caches the result even when it is
								// null or empty, so it is fetched again only when the rule's question changes.
								dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.GrilleAppAnswer,
								                        m_oCNP.GetGrilleAppAnswersForBrand(oRule.ObjectIDGuid1.Value, iBrandID));
							}
							oAnswerList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.GrilleAppAnswer) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.GrilleAppAnswer] : null;
						}

	
						//Validate Rule
						bIsValidRule = ValidateGuidRule(oRule, oQuestionList, oAnswerList, bIsAnswerLevel, iBrandID);	
						break;
					case LinkedObjectsForProductGroups.WindowApp:
						// In the case of window apps, there is no question answer relationship, there's just two columns
						// This is override id this case to avoid additional check code.
						if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.WindowApp)) {
							oQuestionListInt = m_oCNP.GetGrilleAppsForBrand(iBrandID);
							if (oQuestionListInt != null && oQuestionListInt.Count > 0) {
								dictIntsById.Add(LinkedObjectsForProductGroups.WindowApp, oQuestionListInt);
							}
						}
						// Window app rules are matched on ObjectIDInt2 against the grille app
						// list. Clients are not checked for this type.
						if (dictIntsById.ContainsKey(LinkedObjectsForProductGroups.WindowApp) && dictIntsById[LinkedObjectsForProductGroups.WindowApp].Exists(x => x.ID == oRule.ObjectIDInt2)) {
							bIsValidRule = true;
						}
						break;

					case LinkedObjectsForProductGroups.GrillePattern:
						if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.GrillePattern)) {
							oQuestionListInt = m_oCNP.GetGrillePatternsForBrand(iBrandID);
							if (oQuestionListInt != null && oQuestionListInt.Count > 0) {
								dictIntsById.Add(LinkedObjectsForProductGroups.GrillePattern, oQuestionListInt);
							}
						}
						if (dictIntsById.ContainsKey(LinkedObjectsForProductGroups.GrillePattern) && dictIntsById[LinkedObjectsForProductGroups.GrillePattern].Exists(x => x.ID == oRule.ObjectIDInt2)) {
							bIsValidRule = true;
						}
						break;
					case LinkedObjectsForProductGroups.MuntinValue:
					case LinkedObjectsForProductGroups.MuntinPattern:
						// Muntin value and pattern rules share one cached list under the Muntin
						// key and are matched on ObjectIDGuid2. Clients are not checked for these
						// types.
						if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.Muntin)) {
							oQuestionList = m_oCNP.GetMullValuesForBrand(iBrandID);
							if (oQuestionList != null && oQuestionList.Count > 0) {
								dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.Muntin, oQuestionList);
							}
						}
						if (dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.Muntin) && ConvertToList(dictGuidsByLinkType[LinkedObjectsForProductGroups.Muntin]).Exists(x=>x.ID == oRule.ObjectIDGuid2)) {
							bIsValidRule = true;
						}
						break;
					case LinkedObjectsForProductGroups.MuntinType:
						if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinType)) {
							oQuestionListInt = m_oCNP.GetMullTypes(iBrandID);
							if (oQuestionListInt != null && oQuestionListInt.Count > 0) {
								dictIntsById.Add(LinkedObjectsForProductGroups.MuntinType, oQuestionListInt);
							}
						}
						if (dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinType) && dictIntsById[LinkedObjectsForProductGroups.MuntinType].Exists(x => x.ID == oRule.ObjectIDInt2)) {
							bIsValidRule = true;
						}
						break;
					case LinkedObjectsForProductGroups.MuntinHorizontal:
						if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinHorizontal)) {
							oQuestionListInt = m_oCNP.GetMullsForBrand(iBrandID, 1);
							if (oQuestionListInt != null && oQuestionListInt.Count > 0) {
								dictIntsById.Add(LinkedObjectsForProductGroups.MuntinHorizontal, oQuestionListInt);
							}
						}
						if (dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinHorizontal) && dictIntsById[LinkedObjectsForProductGroups.MuntinHorizontal].Exists(x => x.ID == oRule.ObjectIDInt2)) {
							bIsValidRule = true;
						}
						break;
					case LinkedObjectsForProductGroups.MuntinVertical:
						if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinVertical)) {
							oQuestionListInt = m_oCNP.GetMullsForBrand(iBrandID, 0);
							if (oQuestionListInt != null && oQuestionListInt.Count > 0) {
								dictIntsById.Add(LinkedObjectsForProductGroups.MuntinVertical, oQuestionListInt);
							}
						}
						if (dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinVertical) && dictIntsById[LinkedObjectsForProductGroups.MuntinVertical].Exists(x => x.ID == oRule.ObjectIDInt2)) {
							bIsValidRule = true;
						}
						break;
					case LinkedObjectsForProductGroups.MuntinQuestion:
					case LinkedObjectsForProductGroups.MuntinAnswer:
						if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinQuestion)) {
							oQuestionListInt = m_oCNP.GetMullExtensibleQuestionsForBrand(iBrandID);
							if (oQuestionListInt != null && oQuestionListInt.Count > 0) {
								dictIntsById.Add(LinkedObjectsForProductGroups.MuntinQuestion, oQuestionListInt);
							}
						}
						oQuestionListInt = dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinQuestion) ? dictIntsById[LinkedObjectsForProductGroups.MuntinQuestion] : null;

						bIsAnswerLevel = oRule.TargetType == LinkedObjectsForProductGroups.MuntinAnswer;

						if (bIsAnswerLevel){
							if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinAnswer)) {
								oAnswerListInt = m_oCNP.GetMullExtensibleAnswersForBrand(oRule.ObjectIDInt1.Value, iBrandID);
								if (oAnswerListInt != null && oAnswerListInt.Count > 0) {
									dictIntsById.Add(LinkedObjectsForProductGroups.MuntinAnswer, oAnswerListInt);
								}
							}
							oAnswerListInt = dictIntsById.ContainsKey(LinkedObjectsForProductGroups.MuntinAnswer) ? dictIntsById[LinkedObjectsForProductGroups.MuntinAnswer] : null;
						}
						bIsValidRule = ValidateIntRule(oRule, oQuestionListInt, oAnswerListInt, bIsAnswerLevel, iBrandID);
						break;
					case LinkedObjectsForProductGroups.DimensionHeight:
					case LinkedObjectsForProductGroups.DimensionWidth:
						bIsAnswerLevel = oRule.TargetType == LinkedObjectsForProductGroups.DimensionWidth;
						
						if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.DimensionHeight)) {
							oQuestionList = m_oCNP.GetWindowDimensionsForBrand(iBrandID);
							if (oQuestionList != null && oQuestionList.Count > 0) {
								dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.DimensionHeight, oQuestionList);
							}
						}
						oQuestionList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.DimensionHeight) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.DimensionHeight] : null;

						if (bIsAnswerLevel) {
							if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.DimensionWidth)) {
								oAnswerList = m_oCNP.GetWindowDimensionAnswersForBrand(oRule.ObjectIDGuid1.Value, iBrandID);
								if (oAnswerList != null && oAnswerList.Count > 0) {
									dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.DimensionWidth, oAnswerList);
								}
							}
							oAnswerList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.DimensionWidth) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.DimensionWidth] : null;
						}
						bIsValidRule = ValidateGuidRule(oRule, oQuestionList, oAnswerList, bIsAnswerLevel, iBrandID);
						
						break;
					case LinkedObjectsForProductGroups.WindowSetDimensionHeight:
					case LinkedObjectsForProductGroups.WindowSetDimensionWidth:
						bIsAnswerLevel = oRule.TargetType == LinkedObjectsForProductGroups.WindowSetDimensionWidth;
						
						if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowSetDimensionHeight)) {
							oQuestionList = m_oCNP.GetWindowsetDimensionsForBrand(iBrandID);
							if (oQuestionList != null && oQuestionList.Count > 0) {
								dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.WindowSetDimensionHeight, oQuestionList);
							}
						}
						oQuestionList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowSetDimensionHeight) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.WindowSetDimensionHeight] : null;

						if (bIsAnswerLevel) {
							if (!dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowSetDimensionWidth)) {
								oAnswerList = m_oCNP.GetWindowsetDimensionAnswersForBrand(oRule.ObjectIDGuid1.Value, iBrandID);
								if (oAnswerList != null && oAnswerList.Count > 0) {
									dictGuidsByLinkType.Add(LinkedObjectsForProductGroups.WindowSetDimensionWidth, oAnswerList);
								}
							}
							oAnswerList = dictGuidsByLinkType.ContainsKey(LinkedObjectsForProductGroups.WindowSetDimensionWidth) ? dictGuidsByLinkType[LinkedObjectsForProductGroups.WindowSetDimensionWidth] : null;
						}
						bIsValidRule = ValidateGuidRule(oRule, oQuestionList, oAnswerList, bIsAnswerLevel, iBrandID);
						break;
					case LinkedObjectsForProductGroups.Series:
						//This case is the only case where it has only the question part and no answer part. No constants there can be no nulls. 
						if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.Series)) {
							// Series rules have only a question level, so no answer list is
							// passed.
							oQuestionListInt = ZALDETIA.CommonLibrary.EnumHelpers.CreateFromEnumerable<NameIDList, NameID>(from SeriesWindowSetInfo
								oSeries in ZALDETIA.CommonLibrary.EnumHelpers.CreateFromEnumerable<SeriesWindowSetInfoList, SeriesWindowSetInfo>(m_oCNP.GetSeriesForBrand(iBrandID).ActiveSeries)
							                                                                                      select
								                                                                                      new NameID() {
								                                                                                      	ID = oSeries.iSeriesID, Name = oSeries.sSeriesDisplayName
								                                                                                      });

							if (oQuestionListInt != null && oQuestionListInt.Count > 0) {
								dictIntsById.Add(LinkedObjectsForProductGroups.Series, oQuestionListInt);
							}
						}
						oQuestionListInt = dictIntsById.ContainsKey(LinkedObjectsForProductGroups.Series) ? dictIntsById[LinkedObjectsForProductGroups.Series] : null;
						bIsValidRule = ValidateIntRule(oRule, oQuestionListInt, null, false, iBrandID);
						break;
					case LinkedObjectsForProductGroups.WindowSet:
						// A WindowSet rule is checked at answer level only when ObjectIDInt2 is
						// set. The series and window set lists both come from one
						// GetSeriesForBrand call and are cached under separate keys.
						bIsAnswerLevel = oRule.ObjectIDInt2 != null;

						if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.Series) || !dictIntsById.ContainsKey(LinkedObjectsForProductGroups.WindowSet)) {
							ZALDETIA.CommonLibrary.CentralizedProductFiltering.SeriesWindowSetInfoList oWS =
								ZALDETIA.CommonLibrary.EnumHelpers.CreateFromEnumerable<SeriesWindowSetInfoList, SeriesWindowSetInfo>(m_oCNP.GetSeriesForBrand(iBrandID).ActiveSeries);
							if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.Series)) {
								NameIDList oNids = ZALDETIA.CommonLibrary.EnumHelpers.CreateFromEnumerable<NameIDList, NameID>(from SeriesWindowSetInfo oItem
									in oWS
									select
										new NameID() {
											ID = oItem.iSeriesID, Name = oItem.sSeriesDisplayName
										});

								if (oNids != null  && oNids.Count > 0) {
									dictIntsById.Add(LinkedObjectsForProductGroups.Series, oNids);
								}
							}
							if (bIsAnswerLevel) {
								if (!dictIntsById.ContainsKey(LinkedObjectsForProductGroups.WindowSet)) {
									NameIDList oNids = ZALDETIA.CommonLibrary.EnumHelpers.CreateFromEnumerable<NameIDList, NameID>(from SeriesWindowSetInfo oItem
										in oWS
										select
											new NameID() {
												ID = oItem.iWindowSetID, Name = oItem.sWindowSetName
											});

									if (oNids != null && oNids.Count > 0) {
										dictIntsById.Add(LinkedObjectsForProductGroups.WindowSet, oNids);
									}
								}
							}
						}
						oAnswerListInt = dictIntsById.ContainsKey(LinkedObjectsForProductGroups.WindowSet) ? dictIntsById[LinkedObjectsForProductGroups.WindowSet] : null;
						oQuestionListInt = dictIntsById.ContainsKey(LinkedObjectsForProductGroups.Series) ? dictIntsById[LinkedObjectsForProductGroups.Series] : null;
						bIsValidRule = ValidateIntRule(oRule, oQuestionListInt, oAnswerListInt, bIsAnswerLevel, iBrandID);
						break;
					default: 
					// the rules in the default cases are the client rules and they don't fall in with the other rules.  
					// For this reason the default case will only validate clients. 
						if (!oRule.AllClients) {
							bIsValidRule = ValidateClientAndClientGrouping(oRule, m_oAllClients, m_oAllClientGroupings);
						}
						break;
				}
				
				//Collect rules that failed validation
				if (bIsValidRule == false) {
					// The collected rules are matched to grid rows by RuleID in btnCheckErrors.
					oErrorRuleList.Add(oRule);
				}
			}

			return oErrorRuleList;
		}
		
		/// <summary>
		/// checks the guid values against the list of config values etc. 
		/// </summary>
		private bool ValidateGuidRule(CentralizedProductFilterRule oRule, NameGuidValueList oLevel1List, NameGuidValueList oLeve2List, bool bIsAnswerLevel, int iBrandID)
		{
			bool bReturn = false;

			if (oLevel1List != null && oLevel1List.Count > 0 && oLevel1List.Cast<NameGuidValue>().Any(x => x.ID == oRule.ObjectIDGuid1)
				&& (!bIsAnswerLevel || (oLeve2List != null && oLeve2List.Count > 0 && oLeve2List.Cast<NameGuidValue>().Any(x => x.ID == oRule.ObjectIDGuid2)))) {
				bReturn = true;
			}

			//Check to make sure that the Clients and ClientGroupings are correct
			if (bReturn && !oRule.AllClients) {
				bReturn = ValidateClientAndClientGrouping(oRule, m_oAllClients, m_oAllClientGroupings);
			}
			return bReturn;
		}

		/// <summary>
		/// Checks the integer ids against the list of config values etc.
		/// </summary>
		private bool ValidateIntRule(CentralizedProductFilterRule oRule, NameIDList oQuestionLevelList, NameIDList oAnswerLevelList, bool bIsAnswerLevel, int iBrandID)
		{
			bool bReturn = false;

			if (oQuestionLevelList != null && oQuestionLevelList.Count > 0 && oQuestionLevelList.Exists(x => x.ID == oRule.ObjectIDInt1)
				&& (!bIsAnswerLevel || (oAnswerLevelList != null && oAnswerLevelList.Count > 0 && oAnswerLevelList.Exists(x => x.ID == oRule.ObjectIDInt2)))) {
				bReturn = true;
			}
			
			//Check to make sure that the Clients and ClientGroupings are correct
			if (bReturn && !oRule.AllClients) {
				bReturn = ValidateClientAndClientGrouping(oRule, m_oAllClients, m_oAllClientGroupings);
			}
			return bReturn;
		}
		private bool ValidateClientAndClientGrouping(CentralizedProductFilterRule oRule, List<Clients> oAllClients, ClientGroupingForAdminList oAllClientGroupings)
		{
			// cycle thru the clients in the rule to see if they exist
			if (oRule.ClientIds != null && oRule.ClientIds.Count > 0){
				foreach (Guid gClientID in oRule.ClientIds){
					// see if it's a match in the list, if not we don't care about the rest
					if (oAllClients.Exists(x => x.ClientID == gClientID) == false)
					{
						return false;
					}
				}
			}

			// cycle thru the client groups in the rule to see if they still exist
			if (oRule.ClientGroupingIds != null && oRule.ClientGroupingIds.Count > 0){
				foreach (Guid oClientGroupingID in oRule.ClientGroupingIds){
					// see if it's a match in the list, if not we don't care about the rest
					if (oAllClientGroupings.Find(x => x.ClientGroupingID == oClientGroupingID) == null)
					{
						return false;
					}
				}
			}

			return true;
		}

		private List<NameGuidValue> ConvertToList(NameGuidValueList oNameGuidValueList)
		{
			return oNameGuidValueList.Cast<NameGuidValue>().ToList();
		}

		/// <summary>
		/// This method creates a list of type clients from the dataset of all clients.
		/// </summary>
		/// <returns>List of type clients</returns>
		private List<Clients> GetAllClients()
		{
			List<Clients> oAllClients = null;


			using (DataSet ds = m_oAppObject.RemoteDataAccessSQL.GetAllClients(true, ClientFilter.ShowAllNormal, false)) {
				DataTable oDT = ds.Tables[0];

				// Capacity is taken from the row count, since every row becomes one client.
				oAllClients = new List<Clients>(oDT.Rows.Count);

				foreach (DataRow oDR in oDT.Rows) {
					Clients oClient = new Clients();
					// ClientID is cast directly and must not be DBNull. The other columns keep
					// their defaults when null.
					oClient.ClientID = (Guid)oDR["ClientID"];


					object obj = oDR["ClientName"];
					if (obj != DBNull.Value) {
						oClient.ClientName = (String)obj;
					}

					obj = oDR["IntegrationID"];
					if (obj != DBNull.Value) {
						oClient.IntegrationID = (String)obj;
					}

					obj = oDR["IntegrationID2"];
					if (obj != DBNull.Value) {
						oClient.IntegrationID2 = (String)obj;
					}
					oAllClients.Add(oClient);
				}
			}

			return oAllClients;
		}

		#endregion


		#region Control State Override Methods

		public override void Refresh()
		{
			// Rows are reloaded with the stored order values; m_Dirty is left as it is.
			if (cboBrand.SelectedItem is ZALDETIA.CommonLibrary.Brands.CPBrand) {
				ReloadRules(null);
			}
		}


		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Windows Designer Generated Code

		private System.ComponentModel.IContainer components;
		private TenTec.Windows.iGridLib.iGrid grdRules;
		private System.Windows.Forms.ToolStrip tlsMenu;
		private ToolStripLabel toolStripLabel1;
		private System.Windows.Forms.ToolStripComboBox cboBrand;
		private System.Windows.Forms.ToolStripButton btnAdd;
		private System.Windows.Forms.ToolStripButton btnCopy;
		private System.Windows.Forms.ToolStripButton btnEdit;
		private System.Windows.Forms.ToolStripButton btnDelete;
		private System.Windows.Forms.ContextMenuStrip mnuRightClick;
		private System.Windows.Forms.ToolStripMenuItem mnuAdd;
		private System.Windows.Forms.ToolStripMenuItem mnuCopy;
		private System.Windows.Forms.ToolStripMenuItem mnuEdit;
		private System.Windows.Forms.ToolStripMenuItem mnuDelete;
		public System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.ToolStripButton btnClientView;
		private System.Windows.Forms.ToolStripDropDownButton cboImportExport;
		private System.Windows.Forms.ToolStripMenuItem mnuExportSelectGroupsToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem mnuImportSelectGroupsToolStripMenuItem;
		private System.Windows.Forms.ToolStripButton btnMoveDown;
		private System.Windows.Forms.ToolStripButton btnMoveUp;
		private System.Windows.Forms.ToolStripMenuItem mnuMoveUp;
		private System.Windows.Forms.ToolStripMenuItem mnuMoveDown;
		private System.Windows.Forms.ToolStripSeparator tsCheckError;
		private System.Windows.Forms.ToolStripButton btnRestoreOrder;
		private System.Windows.Forms.ToolStripSeparator tsRuleOrder;
		private System.Windows.Forms.ToolStripButton btnCheckErrors;
		private System.Windows.Forms.ToolStripSeparator tsAdd;
		private System.Windows.Forms.ToolStripSeparator tsCopy;
		private System.Windows.Forms.ToolStripSeparator tsEdit;
		private System.Windows.Forms.ToolStripSeparator tsDelete;
		private System.Windows.Forms.ToolStripSeparator tsImport;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CtrlCentralizedProductFilterRules));
			this.grdRules = new TenTec.Windows.iGridLib.iGrid();
			this.mnuRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.mnuAdd = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuCopy = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuEdit = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuDelete = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuMoveUp = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuMoveDown = new System.Windows.Forms.ToolStripMenuItem();
			this.tlsMenu = new System.Windows.Forms.ToolStrip();
			this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
			this.cboBrand = new System.Windows.Forms.ToolStripComboBox();
			this.btnCheckErrors = new System.Windows.Forms.ToolStripButton();
			this.tsCheckError = new System.Windows.Forms.ToolStripSeparator();
			this.btnMoveUp = new System.Windows.Forms.ToolStripButton();
			this.btnMoveDown = new System.Windows.Forms.ToolStripButton();
			this.btnRestoreOrder = new System.Windows.Forms.ToolStripButton();
			this.tsRuleOrder = new System.Windows.Forms.ToolStripSeparator();
			this.btnAdd = new System.Windows.Forms.ToolStripButton();
			this.tsAdd = new System.Windows.Forms.ToolStripSeparator();
			this.btnCopy = new System.Windows.Forms.ToolStripButton();
			this.tsCopy = new System.Windows.Forms.ToolStripSeparator();
			this.btnEdit = new System.Windows.Forms.ToolStripButton();
			this.tsEdit = new System.Windows.Forms.ToolStripSeparator();
			this.btnDelete = new System.Windows.Forms.ToolStripButton();
			this.tsDelete = new System.Windows.Forms.ToolStripSeparator();
			this.btnClientView = new System.Windows.Forms.ToolStripButton();
			this.tsImport = new System.Windows.Forms.ToolStripSeparator();
			this.cboImportExport = new System.Windows.Forms.ToolStripDropDownButton();
			this.mnuExportSelectGroupsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuImportSelectGroupsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.btnCancel = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.grdRules)).BeginInit();
			this.mnuRightClick.SuspendLayout();
			this.tlsMenu.SuspendLayout();
			this.SuspendLayout();
			// 
			// grdRules
			// 
			this.grdRules.AutoResizeCols = true;
			this.grdRules.ContextMenuStrip = this.mnuRightClick;
			resources.ApplyResources(this.grdRules, "grdRules");
			this.grdRules.ForeColor = System.Drawing.SystemColors.WindowText;
			this.grdRules.Header.AllowPress = false;
			this.grdRules.Header.Height = ((int)(resources.GetObject("grdRules.Header.Height")));
			this.grdRules.Header.HotTrackFlags = ((TenTec.Windows.iGridLib.iGHdrHotTrackFlags)(TenTec.Windows.iGridLib.iGHdrHotTrackFlags.None));
			this.grdRules.Name = "grdRules";
			this.grdRules.ReadOnly = true;
			this.grdRules.RowHeader.Visible = true;
			this.grdRules.RowHeader.Width = ((int)(resources.GetObject("grdRules.RowHeader.Width")));
			this.grdRules.RowMode = true;
			this.grdRules.TreeCol = null;
			this.grdRules.TreeLines.Color = System.Drawing.SystemColors.WindowText;
			this.grdRules.CellDoubleClick += new TenTec.Windows.iGridLib.iGCellDoubleClickEventHandler(this.grdRules_CellDoubleClick);
			// 
			// mnuRightClick
			// 
			this.mnuRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuAdd,
            this.mnuCopy,
            this.mnuEdit,
            this.mnuDelete,
            this.mnuMoveUp,
            this.mnuMoveDown});
			this.mnuRightClick.Name = "mnuRightClick";
			resources.ApplyResources(this.mnuRightClick, "mnuRightClick");
			// 
			// mnuAdd
			// 
			this.mnuAdd.Name = "mnuAdd";
			resources.ApplyResources(this.mnuAdd, "mnuAdd");
			this.mnuAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// mnuCopy
			// 
			this.mnuCopy.Name = "mnuCopy";
			resources.ApplyResources(this.mnuCopy, "mnuCopy");
			this.mnuCopy.Click += new System.EventHandler(this.btnCopy_Click);
			// 
			// mnuEdit
			// 
			this.mnuEdit.Name = "mnuEdit";
			resources.ApplyResources(this.mnuEdit, "mnuEdit");
			this.mnuEdit.Click += new System.EventHandler(this.btnEdit_Click);
			// 
			// mnuDelete
			// 
			this.mnuDelete.Name = "mnuDelete";
			resources.ApplyResources(this.mnuDelete, "mnuDelete");
			this.mnuDelete.Click += new System.EventHandler(this.btnDelete_Click);
			// 
			// mnuMoveUp
			// 
			this.mnuMoveUp.Name = "mnuMoveUp";
			resources.ApplyResources(this.mnuMoveUp, "mnuMoveUp");
			this.mnuMoveUp.Click += new System.EventHandler(this.btnMoveUp_Click);
			// 
			// mnuMoveDown
			// 
			this.mnuMoveDown.Name = "mnuMoveDown";
			resources.ApplyResources(this.mnuMoveDown, "mnuMoveDown");
			this.mnuMoveDown.Click += new System.EventHandler(this.btnMoveDown_Click);
			// 
			// tlsMenu
			// 
			this.tlsMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabel1,
            this.cboBrand,
            this.btnCheckErrors,
            this.tsCheckError,
            this.btnMoveUp,
            this.btnMoveDown,
            this.btnRestoreOrder,
            this.tsRuleOrder,
            this.btnAdd,
            this.tsAdd,
            this.btnCopy,
            this.tsCopy,
            this.btnEdit,
            this.tsEdit,
            this.btnDelete,
            this.tsDelete,
            this.btnClientView,
            this.tsImport,
            this.cboImportExport});
			resources.ApplyResources(this.tlsMenu, "tlsMenu");
			this.tlsMenu.Name = "tlsMenu";
			// 
			// toolStripLabel1
			// 
			this.toolStripLabel1.Name = "toolStripLabel1";
			resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
			// 
			// cboBrand
			// 
			this.cboBrand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboBrand.Items.AddRange(new object[] {
            resources.GetString("cboBrand.Items")});
			this.cboBrand.Name = "cboBrand";
			resources.ApplyResources(this.cboBrand, "cboBrand");
			this.cboBrand.SelectedIndexChanged += new System.EventHandler(this.cboBrand_SelectedIndexChanged);
			// 
			// btnCheckErrors
			// 
			this.btnCheckErrors.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.btnCheckErrors, "btnCheckErrors");
			this.btnCheckErrors.Name = "btnCheckErrors";
			this.btnCheckErrors.Click += new System.EventHandler(this.btnCheckErrors_Click);
			// 
			// tsCheckError
			// 
			this.tsCheckError.Name = "tsCheckError";
			resources.ApplyResources(this.tsCheckError, "tsCheckError");
			// 
			// btnMoveUp
			// 
			this.btnMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.btnMoveUp, "btnMoveUp");
			this.btnMoveUp.Name = "btnMoveUp";
			this.btnMoveUp.Click += new System.EventHandler(this.btnMoveUp_Click);
			// 
			// btnMoveDown
			// 
			this.btnMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.btnMoveDown, "btnMoveDown");
			this.btnMoveDown.Name = "btnMoveDown";
			this.btnMoveDown.Click += new System.EventHandler(this.btnMoveDown_Click);
			// 
			// btnRestoreOrder
			// 
			this.btnRestoreOrder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.btnRestoreOrder, "btnRestoreOrder");
			this.btnRestoreOrder.Name = "btnRestoreOrder";
			this.btnRestoreOrder.Click += new System.EventHandler(this.btnRestoreOrder_Click);
			// 
			// tsRuleOrder
			// 
			this.tsRuleOrder.Name = "tsRuleOrder";
			resources.ApplyResources(this.tsRuleOrder, "tsRuleOrder");
			// 
			// btnAdd
			// 
			this.btnAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.btnAdd, "btnAdd");
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Padding = new System.Windows.Forms.Padding(8, 0, 8, 0);
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// tsAdd
			// 
			this.tsAdd.Name = "tsAdd";
			resources.ApplyResources(this.tsAdd, "tsAdd");
			// 
			// btnCopy
			// 
			this.btnCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.btnCopy, "btnCopy");
			this.btnCopy.Name = "btnCopy";
			this.btnCopy.Padding = new System.Windows.Forms.Padding(8, 0, 8, 0);
			this.btnCopy.Click += new System.EventHandler(this.btnCopy_Click);
			// 
			// tsCopy
			// 
			this.tsCopy.Name = "tsCopy";
			resources.ApplyResources(this.tsCopy, "tsCopy");
			// 
			// btnEdit
			// 
			this.btnEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.btnEdit, "btnEdit");
			this.btnEdit.Name = "btnEdit";
			this.btnEdit.Padding = new System.Windows.Forms.Padding(8, 0, 8, 0);
			this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
			// 
			// tsEdit
			// 
			this.tsEdit.Name = "tsEdit";
			resources.ApplyResources(this.tsEdit, "tsEdit");
			// 
			// btnDelete
			// 
			this.btnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.btnDelete, "btnDelete");
			this.btnDelete.Name = "btnDelete";
			this.btnDelete.Padding = new System.Windows.Forms.Padding(8, 0, 8, 0);
			this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
			// 
			// tsDelete
			// 
			this.tsDelete.Name = "tsDelete";
			resources.ApplyResources(this.tsDelete, "tsDelete");
			// 
			// btnClientView
			// 
			this.btnClientView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.btnClientView, "btnClientView");
			this.btnClientView.Name = "btnClientView";
			this.btnClientView.Padding = new System.Windows.Forms.Padding(8, 0, 8, 0);
			this.btnClientView.Click += new System.EventHandler(this.btnStoreView_Click);
			// 
			// tsImport
			// 
			this.tsImport.Name = "tsImport";
			resources.ApplyResources(this.tsImport, "tsImport");
			// 
			// cboImportExport
			// 
			this.cboImportExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.cboImportExport.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuExportSelectGroupsToolStripMenuItem,
            this.mnuImportSelectGroupsToolStripMenuItem});
			resources.ApplyResources(this.cboImportExport, "cboImportExport");
			this.cboImportExport.Name = "cboImportExport";
			// 
			// mnuExportSelectGroupsToolStripMenuItem
			// 
			this.mnuExportSelectGroupsToolStripMenuItem.Name = "mnuExportSelectGroupsToolStripMenuItem";
			resources.ApplyResources(this.mnuExportSelectGroupsToolStripMenuItem, "mnuExportSelectGroupsToolStripMenuItem");
			this.mnuExportSelectGroupsToolStripMenuItem.Click += new System.EventHandler(this.ExportSelectGroupsToolStripMenuItem_Click);
			// 
			// mnuImportSelectGroupsToolStripMenuItem
			// 
			this.mnuImportSelectGroupsToolStripMenuItem.Name = "mnuImportSelectGroupsToolStripMenuItem";
			resources.ApplyResources(this.mnuImportSelectGroupsToolStripMenuItem, "mnuImportSelectGroupsToolStripMenuItem");
			this.mnuImportSelectGroupsToolStripMenuItem.Click += new System.EventHandler(this.ImportSelectGroupsToolStripMenuItem_Click);
			// 
			// btnCancel
			//
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// FormCentralizedFilteringRules
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.grdRules);
			this.Controls.Add(this.tlsMenu);
			this.Controls.Add(this.btnCancel);
			this.Name = "FormCentralizedProductFilterRules";
			((System.ComponentModel.ISupportInitialize)(this.grdRules)).EndInit();
			this.mnuRightClick.ResumeLayout(false);
			this.tlsMenu.ResumeLayout(false);
			this.tlsMenu.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		private class InvalidImportDataException : Exception
		{
			/// <summary>
			/// Holds the XML element or attribute name shown in the import error message.
			/// </summary>
			public string Field { get; set; }

			public InvalidImportDataException(string sField)
			{
				Field = sField;
			}
		}
	}
}
