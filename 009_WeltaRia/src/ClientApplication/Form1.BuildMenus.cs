/*
 * Tears down and rebuilds the form's main menu strip. BuildMenus is the entry point. On any build
 * but the first, it calls ClearExistingMenus, which empties mainMenu1, detaches the Click and
 * DropDownOpening handlers from the old items and sets the menu fields to null. It then builds the
 * File menu every time, and builds Tools, Search and Help only when the user's security checks,
 * and vendor mode for Search, allow them. A null menu field is the shared signal both methods use
 * to mean "not built". It decides which blocks of the teardown run and which drop-downs get their
 * layout resumed.
 */
using System;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Windows.Interop;


using TenTec.Windows.iGridLib;
using ZALDETIA.HelperClasses;
using ZALDETIA.LocalDataAccess;
using Label = System.Windows.Forms.Label;

namespace WeltaRia.ClientApplication
{
	public partial class Form1 :
		Form
	{
		/// <summary>
		/// Undoes a previous build so BuildMenus can start again from null fields. Each item field
		/// is checked for null. If it is set, its handler is removed with the same method that was
		/// attached, and then the field is nulled. An item that was never built is skipped without
		/// error, so hidden menus and missing options need no special handling.
		/// </summary>
		private void ClearExistingMenus()
		{
			// Clearing the strip first takes the top-level menus off the form. The fields still
			// reference the old items, so their handlers can still be detached below.
			mainMenu1.Items.Clear();
			// Child items are checked only inside their parent's block. If a top-level field such
			// as mnuFile is null, none of its children are touched, even if their own fields are
			// still set.
			if(mnuFile != null)
			{
				// The File menu has a handler on the menu itself, for its DropDownOpening event,
				// as well as Click handlers on its items.
				mnuFile.DropDownOpening -= this.mnuFile_DropDownOpening;
				mnuFile = null;
				if(mnuNew != null)
				{
					// The parent field is nulled before its children are handled. This is harmless
					// because each child has its own field and is reached through that field, not
					// through the parent.
					mnuNew = null;
					if(mnuNewContact != null)
					{
						mnuNewContact.Click -= mnuNewContact_Click;
						mnuNewContact = null;
					}
					if(mnuNewProject != null)
					{
						mnuNewProject.Click -= mnuNewProject_Click;
						mnuNewProject = null;
					}
					if(menuItemFileNewQuote != null)
					{
						menuItemFileNewQuote.Click -= menuItemFileNewQuote_Click;
						menuItemFileNewQuote = null;
					}
					if(menuItemFileNewPO != null)
					{
						menuItemFileNewPO.Click -= FileNewPOMenuItem_Click;
						menuItemFileNewPO = null;
					}
				}
				if(menuItemEdit != null)
				{
					menuItemEdit = null;
					if(menuItemEditContact != null)
					{
						menuItemEditContact.Click -= menuItemEditContact_Click;
						menuItemEditContact = null;
					}
				}
				if(mnuCloseQuote != null)
				{
					mnuCloseQuote.Click -= mnuCloseQuote_Click;
					mnuCloseQuote = null;
				}
				if(closeAllButToolStripMenuItem != null)
				{
					closeAllButToolStripMenuItem.Click -= closeAllButToolStripMenuItem_Click;
					closeAllButToolStripMenuItem = null;
				}
				if(closeAllToolStripMenuItem != null)
				{
					closeAllToolStripMenuItem.Click -= closeAllToolStripMenuItem_Click;
					closeAllToolStripMenuItem = null;
				}
				// Separators have no handlers, so dropping the reference is all the teardown they
				// need.
				sepFileMenu1 = null;
				if(mnuSaveQuote != null)
				{
					mnuSaveQuote.Click -= mnuSaveQuote_Click;
					mnuSaveQuote = null;
				}
				if (saveAllToolStripMenuItem != null)
				{
					saveAllToolStripMenuItem.Click -= saveAllToolStripMenuItem_Click;
					saveAllToolStripMenuItem = null;
				}
				// This is a separator, so it is only nulled, like sepFileMenu1 above.
				menuItemImportSeperator = null;
				if(menuItemImportQuote != null)
				{
					menuItemImportQuote.Click -= this.menuItemImportQuote_Click;
					menuItemImportQuote = null;
				}
				if(menuItemIntegrationExport != null)
				{
					// menuItemIntegrationExport is only a submenu holder with no Click handler of
					// its own. Its four export items and the field chooser each carry a handler.
					menuItemIntegrationExport = null;
					if(mnuIntegrationExportToFile != null)
					{
						mnuIntegrationExportToFile.Click -= mnuIntegrationExportToFile_Click;
						mnuIntegrationExportToFile = null;
					}

					if (mnuIntegrationExportToFileNoImages != null)
					{
						mnuIntegrationExportToFileNoImages.Click -= mnuIntegrationExportToFileNoImages_Click;
						mnuIntegrationExportToFileNoImages = null;
					}

					if(mnuIntegrationExportToClipboard != null)
					{
						mnuIntegrationExportToClipboard.Click -= mnuIntegrationExportToClipboard_Click;
						mnuIntegrationExportToClipboard = null;
					}

					if (mnuIntegrationExportToClipboardNoImages != null)
					{
						mnuIntegrationExportToClipboardNoImages.Click -= mnuIntegrationExportToClipboardNoImages_Click;
						mnuIntegrationExportToClipboardNoImages = null;
					}

					if (menuItemChooseExportFields != null)
					{
						menuItemChooseExportFields.Click -= menuItemChooseExportFields_Click;
						menuItemChooseExportFields = null;
					}
				}
				if(menuItemExportQuote != null)
				{
					menuItemExportQuote = null;
					if(menuItemExportQuoteToFile != null)
					{
						menuItemExportQuoteToFile.Click -= this.menuItemExportQuoteToFile_Click;
						menuItemExportQuoteToFile = null;
					}

					if (menuItemExportQuoteToFileNoImages != null)
					{
						menuItemExportQuoteToFileNoImages.Click -= this.menuItemExportQuoteToFileNoImages_Click;
						menuItemExportQuoteToFileNoImages = null;
					}

					if(menuItemExportQuoteToClipBoard != null)
					{
						menuItemExportQuoteToClipBoard.Click -= this.menuItemExportQuoteToClipboard_Click;
						menuItemExportQuoteToClipBoard = null;
					}

					if (menuItemExportQuoteToClipBoardNoImages != null)
					{
						menuItemExportQuoteToClipBoardNoImages.Click -= this.menuItemExportQuoteToClipboardNoImages_Click;
						menuItemExportQuoteToClipBoardNoImages = null;
					}
				}
				menuItemExportSeperator = null;
				if (menuItemCredit != null)
				{
					menuItemCredit.Click -= this.menuItemCredit_Click;
					menuItemCredit = null;
				}
				sepFileMenu2 = null;
				if (mnuPrintReport != null)
				{
					// The print item's handler is OnPrintQuote rather than a _Click method.
					// Removing with -= only takes effect when it names the same method and target
					// that were added, so this line must match whatever the File initializer
					// attaches.
					mnuPrintReport.Click -= this.OnPrintQuote;
					mnuPrintReport = null;
				}

				sepFileMenu3 = null;
				if(mnuExit != null)
				{
					mnuExit.Click -= this.FileExit_Click;
					mnuExit = null;
				}

			}
			// Tools teardown. It also covers the custom menu options, whose items exist only as
			// entries in the Tools drop-down and have no fields of their own.
			if(mnuTools != null)
			{
				// The custom option list is fetched again here with fresh parameters built from
				// AppObject, not kept from the build. Matching relies on this call returning the
				// same option names and click handlers as it did when the menu was built.
				WeltaRia.ProgrammingPoints.GetCustomerCPMenuOptionsParameters oGetMenuParams = new WeltaRia.ProgrammingPoints.GetCustomerCPMenuOptionsParameters(this.AppObject);
				foreach(ZALDETIA.CommonLibrary.CustomerCPMenuOption oMenuOption in this.m_oProgrammingPoints.GetCustomMenuOptions(oGetMenuParams))
				{
					// The string indexer of ToolStripItemCollection looks an item up by its Name
					// and returns null when no item has that key. An option that was not added to
					// the menu is therefore skipped by the check below.
					ToolStripItem oToolItem = mnuTools.DropDownItems[oMenuOption.Name];
					if(oToolItem != null)
					{
						// A new EventHandler wrapping the same method and target compares equal to
						// the delegate that was added, so the original subscription is removed. If
						// ClickEvent now refers to a different method or target, nothing is
						// removed and no error is raised.
						oToolItem.Click -= new EventHandler(oMenuOption.ClickEvent);
					}
				}
				// mnuTools is nulled only after the loop, because the loop needs its DropDownItems
				// to find the custom option items.
				mnuTools = null;
				if(mnuUserPreferences != null)
				{
					mnuUserPreferences.Click -= mnuUserPreferences_Click;
					mnuUserPreferences = null;
				}
				if(mnuMessageManagement != null)
				{
					// Writing new EventHandler(...) and naming the method group directly, as in
					// the lines above, produce equal delegates, so both forms of -= remove the
					// same subscription.
					mnuMessageManagement.Click -= new EventHandler(mnuMessageManagement_Click);
					mnuMessageManagement = null;
				}
				if(menuItemExportManagement != null)
				{
					menuItemExportManagement.Click -= new EventHandler(menuItemExportManagement_Click);
					menuItemExportManagement = null;
				}
				if(mnuUploadQuotes != null)
				{
					mnuUploadQuotes.Click -= new EventHandler(this.mnuUploadQuotes_Click);
					mnuUploadQuotes = null;
				}
				if(menuItemPKManagement != null)
				{
					menuItemPKManagement.Click -= new EventHandler(this.menuItemPKManagement_Click);
					menuItemPKManagement = null;
				}
				if(menuItemQuoteImportExport != null)
				{
					this.menuItemQuoteImportExport.Click -= new EventHandler(this.menuItemQuoteImportExport_Click);
					this.menuItemQuoteImportExport = null;
				}
				if(menuImportEDI != null)
				{
					this.menuImportEDI.Click -= new EventHandler(this.menuImportEDI_Click);
					this.menuImportEDI = null;
				}
				if (menuImportXMLEDI != null)
				{
					this.menuImportXMLEDI.Click -= new EventHandler(this.menuImportXMLEDI_Click);
					this.menuImportXMLEDI = null;
				}
				if(menuItemCentralContacts != null)
				{
					this.menuItemCentralContacts.Click -= new EventHandler(this.menuItemCentralContacts_Click);
					this.menuItemCentralContacts = null;
				}
				if(menuItemCustomItems != null)
				{
					this.menuItemCustomItems.Click -= new EventHandler(this.menuItemCustomItems_Click);
					this.menuItemCustomItems = null;
				}
				if(mnuItmToolsAdmin != null)
				{
					mnuItmToolsAdmin.Click -= mnuItmToolsAdmin_Click;
					mnuItmToolsAdmin = null;
				}
				if (toolStripMenuItemQBMSIntegration != null)
				{
					toolStripMenuItemQBMSIntegration.Click -= new EventHandler(toolStripMenuItemQBMSIntegration_Click);
					toolStripMenuItemQBMSIntegration = null;
				}
				if(toolStripMenuItemVendors != null)
				{
					// Submenu holders such as the Vendors item have no handler. Only their leaf
					// items, the two settings entries, need detaching.
					toolStripMenuItemVendors = null;
					if(userSettingsToolStripMenuItemVendorUserSettings != null)
					{
						userSettingsToolStripMenuItemVendorUserSettings.Click -= this.userSettingsToolStripMenuItemVendorUserSettings_Click;
						userSettingsToolStripMenuItemVendorUserSettings = null;
					}
					if(vendorSettingsToolStripMenuItem != null)
					{
						vendorSettingsToolStripMenuItem.Click -= this.vendorSettingsToolStripMenuItem_Click;
						vendorSettingsToolStripMenuItem = null;
					}
				}
				if(toolStripMenuItemWorkflowQ != null)
				{
					// The Workflow submenu holder has six leaf items below, each with its own
					// Click handler.
					toolStripMenuItemWorkflowQ = null;
					if(WorkflowQtoolStripMenuStatus != null)
					{
						WorkflowQtoolStripMenuStatus.Click -= this.WorkflowQtoolStripMenuStatus_Click;
						WorkflowQtoolStripMenuStatus = null;
					}
					if(WorkflowQtoolStripMenuGroup != null)
					{
						WorkflowQtoolStripMenuGroup.Click -= this.WorkflowQtoolStripMenuGroup_Click;
						WorkflowQtoolStripMenuGroup = null;
					}
					if (WorkflowManagementMenuItem != null)
					{
						WorkflowManagementMenuItem.Click -= this.WorkflowManagementMenuItem_Click;
						WorkflowManagementMenuItem = null;
					}
					if (GroupManagementMenuItem != null)
					{
						GroupManagementMenuItem.Click -= this.GroupManagementMenuItem_Click;
						GroupManagementMenuItem = null;
					}
					if (WorkflowUnavailableDatesMenuItem != null)
					{
						WorkflowUnavailableDatesMenuItem.Click -= this.WorkflowUnavailableDatesMenuItem_Click;
						WorkflowUnavailableDatesMenuItem = null;
					}
					if (CustomProcessWorkFlowMenuItem != null)
					{
						CustomProcessWorkFlowMenuItem.Click -= this.CustomProcessWorkFlowMenuItem_Click;
						CustomProcessWorkFlowMenuItem = null;
					}
				}
				if(toolStripMenuItemInstallationCharges != null)
				{
					toolStripMenuItemInstallationCharges.Click -= this.toolStripMenuItemInstallationCharges_Click;
					toolStripMenuItemInstallationCharges = null;
				}
				if( mnuItmToolsBatchPrinting != null )
				{
					mnuItmToolsBatchPrinting.Click -= new EventHandler( this.mnuItmToolsBatchPrinting_Click );
					mnuItmToolsBatchPrinting = null;
				}
				// This is a separator with no handler, so it is only nulled.
				sepToolsMenu1 = null;
				if(menuItemGroupSecurity != null)
				{
					menuItemGroupSecurity.Click -= menuItemGroupSecurity_Click;
					menuItemGroupSecurity = null;
				}
				if (menuItemCustomSetupCharges != null)
				{
					menuItemCustomSetupCharges.Click -= new EventHandler(menuItemCustomSetupCharges_Click);
					menuItemCustomSetupCharges = null;
				}
				if(menuItemUserMangement != null)
				{
					menuItemUserMangement.Click -= menuItemUserMangement_Click;
					menuItemUserMangement = null;
				}
				if(menuItemClientMangement != null)
				{
					menuItemClientMangement.Click -= menuItemClientMangement_Click;
					menuItemClientMangement = null;
				}
				if(menuItemInstaller != null)
				{
					menuItemInstaller.Click -= new EventHandler(menuItemInstaller_Click);
					menuItemInstaller = null;
				}
				if(miReasonCodes != null)
				{
					miReasonCodes.Click -= new EventHandler(miReasonCodes_Click);
					miReasonCodes = null;
				}
				if(toolStripMenuItemClientDisclaimers != null)
				{
					toolStripMenuItemClientDisclaimers.Click -= new EventHandler(toolStripMenuItemClientDisclaimers_Click);
					toolStripMenuItemClientDisclaimers = null;
				}
				if(menuItemRequiredData != null)
				{
					menuItemRequiredData.Click -= new EventHandler(menuItemRequiredData_Click);
					menuItemRequiredData = null;
				}
				if(menuExclusionDates != null)
				{
					menuExclusionDates.Click -= new EventHandler(menuExclusionDates_Click);
					menuExclusionDates = null;
				}
				if(miManageMOTD != null)
				{
					miManageMOTD.Click -= new EventHandler(miManageMOTD_Click);
					miManageMOTD = null;
				}
				if(menuSetupDiscountCodes != null)
				{
					menuSetupDiscountCodes.Click -= new EventHandler(menuSetupDiscountCodes_Click);
					menuSetupDiscountCodes = null;
				}
				if(mnuToolsProductTypes != null)
				{
					mnuToolsProductTypes.Click -= new EventHandler(mnuToolsProductTypes_Click);
					mnuToolsProductTypes = null;
				}
				if(mnuToolsSetupHeldItemTypes != null)
				{
					mnuToolsSetupHeldItemTypes.Click -= new EventHandler(mnuToolsSetupHeldItemTypes_Click);
					mnuToolsSetupHeldItemTypes = null;
				}
				if(menuSetupPromotions != null)
				{
					menuSetupPromotions.Click -= new EventHandler(menuSetupPromotions_Click);
					menuSetupPromotions = null;
				}
				if(menuItemSetupTaxCodes != null)
				{
					menuItemSetupTaxCodes.Click -= new EventHandler(menuItemSetupTaxCodes_Click);
					menuItemSetupTaxCodes = null;
				}
				if (tsmiPricingSettings != null)
				{
					tsmiPricingSettings.Click -= new EventHandler(tsmiPricingSettings_Click);
					tsmiPricingSettings = null;
				}
				if(menuResourceScheduling != null)
				{
					// The Resource Scheduling holder is nulled first; then its three leaf items
					// are detached one by one.
					menuResourceScheduling = null;
					if(miResourceGroups != null)
					{
						miResourceGroups.Click -= new EventHandler(miResourceGroups_Click);
						miResourceGroups = null;
					}
					if(miSchedulableUsers != null)
					{
						miSchedulableUsers.Click -= new EventHandler(miSchedulableUsers_Click);
						miSchedulableUsers = null;
					}
					if(miCancellationReasons != null)
					{
						miCancellationReasons.Click -= new EventHandler(miCancellationReasons_Click);
						miCancellationReasons = null;
					}
				}
				if(mnuTouchTimes != null)
				{
					mnuTouchTimes = null;
					if(mnuTouchTimeSetup != null)
					{
						mnuTouchTimeSetup.Click -= new EventHandler(mnuTouchTimeSetup_Click);
						mnuTouchTimeSetup = null;
					}
					if(mnuTouchTimePricing != null)
					{
						mnuTouchTimePricing.Click -= new EventHandler(mnuTouchTimePricing_Click);
						mnuTouchTimePricing = null;
					}
				}
				if(mnuTraining != null)
				{
					mnuTraining.Click -= new EventHandler(mnuTraining_Click);
					mnuTraining = null;
				}
				if(tsmiWarranties != null)
				{
					tsmiWarranties.Click -= new EventHandler(tsmiWarranties_Click);
					tsmiWarranties = null;
				}
				if (menuItemOrderHoldQueue != null)
				{
					menuItemOrderHoldQueue.Click -= this.menuItemOrderHoldQueue_Click;
					menuItemOrderHoldQueue = null;
				}
				if(mnuChangePassword != null)
				{
					mnuChangePassword.Click -= mnuChangePassword_Click;
					mnuChangePassword = null;
				}
				if(mnuToolsAttributeSignOffDisclaimer != null)
				{
					mnuToolsAttributeSignOffDisclaimer.Click -= this.mnuToolsAttributeSignOffDisclaimer_Click;
					mnuToolsAttributeSignOffDisclaimer = null;
				}
				if(mnuToolsSupportUser != null)
				{
					mnuToolsSupportUser.Click -= new EventHandler(mnuToolsSupportUser_Click);
					mnuToolsSupportUser = null;
				}
				sepToolsMenu2 = null;
				if(mnuDeveloperTools != null)
				{
					mnuDeveloperTools.Click -= this.mnuDeveloperTools_Click;
					mnuDeveloperTools = null;
				}
				if (menuConnectivityTests != null)
				{
					menuConnectivityTests.Click -= new EventHandler(this.menuConnectivityTests_Click);
					menuConnectivityTests = null;
				}
				if(menuItemOptions != null)
				{
					menuItemOptions.Click -= new EventHandler(menuItemOptions_Click);
					menuItemOptions = null;
				}
				if (menuItemRepriceQuotes != null)
				{
					menuItemRepriceQuotes.Click -= new EventHandler(menuItemRepriceQuotes_Click);
					menuItemRepriceQuotes = null;
				}
				sepToolsMenu3 = null;
				if(menuServerLogs != null)
				{
					// The server logs submenu nests two more submenus, one for remote SQL logs and
					// one for application errors. Each level is guarded by its own parent's null
					// check.
					menuServerLogs = null;
					if(menuItemIntegrationLog != null)
					{
						menuItemIntegrationLog.Click -= new EventHandler( menuItemIntegrationLog_Click );
						menuItemIntegrationLog = null;
					}
					if(menuItemServerProcessingLog != null)
					{
						menuItemServerProcessingLog.Click -= new EventHandler( menuItemServerProcessingLog_Click );
						menuItemServerProcessingLog = null;
					}
					if(menuItemHashCodeLog != null)
					{
						menuItemHashCodeLog.Click -= new EventHandler(this.menuItemHashCodeLog_Click);
						menuItemHashCodeLog = null;
					}

					if(remoteSQLLogToolStripMenuItem != null)
					{
						// The remote SQL logs holder has no handler. Its four log viewers below
						// each have one.
						remoteSQLLogToolStripMenuItem = null;
						if(auditLogToolStripMenuItem != null)
						{
							auditLogToolStripMenuItem.Click -= this.auditLogToolStripMenuItem_Click;
							auditLogToolStripMenuItem = null;
						}
						if(exceptionLogToolStripMenuItem != null)
						{
							exceptionLogToolStripMenuItem.Click -= this.exceptionLogToolStripMenuItem_Click;
							exceptionLogToolStripMenuItem = null;
						}
						if(functionLogToolStripMenuItem != null)
						{
							functionLogToolStripMenuItem.Click -= functionLogToolStripMenuItem_Click;
							functionLogToolStripMenuItem = null;
						}
						if(currentSessionsToolStripMenuItem != null)
						{
							currentSessionsToolStripMenuItem.Click -= currentSessionsToolStripMenuItem_Click;
							currentSessionsToolStripMenuItem = null;
						}
					}
					if(applicationErrorsToolStripMenuItem != null)
					{
						// The application errors holder gathers three database items, each
						// detached separately.
						applicationErrorsToolStripMenuItem = null;
						if (archiveDBToolStripMenuItem != null)
						{
							archiveDBToolStripMenuItem.Click -= this.archiveDBToolStripMenuItem_Click;
							archiveDBToolStripMenuItem = null;
						}
						if (archiveCenterpointDBToolStripMenuItem != null)
						{
							archiveCenterpointDBToolStripMenuItem.Click -= this.archiveCenterpointDBToolStripMenuItem_Click;
							archiveCenterpointDBToolStripMenuItem = null;
						}
						if (centerpointDBToolStripMenuItem != null)
						{
							centerpointDBToolStripMenuItem.Click -= this.centerpointDBToolStripMenuItem_Click;
							centerpointDBToolStripMenuItem = null;
						}
					}
				}
				if(IntegrationManagerMenu != null)
				{
					IntegrationManagerMenu.Click -= new EventHandler(this.IntegrationManagerMenu_Click);
					IntegrationManagerMenu = null;
				}
				// This item has its own Click handler and also holds child items.
				// menuItemCreditMemoAll and menuItemCreditMemo both detach
				// menuItemCreditMemo_Click, so one method serves both entries.
				if(menuItemCreditMemoAll != null)
				{
					menuItemCreditMemoAll.Click -= new EventHandler(menuItemCreditMemo_Click);
					menuItemCreditMemoAll = null;
					if(menuItemCreditMemoType != null)
					{
						menuItemCreditMemoType.Click -= menuItemCreditMemoType_Click;
						menuItemCreditMemoType = null;
					}
					if(menuItemCreditMemo != null)
					{
						menuItemCreditMemo.Click -= menuItemCreditMemo_Click;
						menuItemCreditMemo = null;
					}
				}
				if( menuItemFaxQueue != null )
				{
					menuItemFaxQueue.Click -= new EventHandler( menuItemFaxQueue_Click );
					menuItemFaxQueue = null;
				}
				if(menuItemPKTesting != null)
				{
					menuItemPKTesting.Click -= new EventHandler(menuItemPKTesting_Click);
					menuItemPKTesting = null;
				}
				if(menuItemSKUManagement != null)
				{
					menuItemSKUManagement.Click -= new EventHandler(menuItemSKUManagement_Click);
					menuItemSKUManagement = null;
				}
				if(menuLimitedActionsIO != null)
				{
					menuLimitedActionsIO.Click -= new EventHandler(menuLimitedActionsIO_Click);
					menuLimitedActionsIO = null;
				}
				if(menuItemTouchQuote != null)
				{
					this.menuItemTouchQuote.Click -= new EventHandler(this.menuItemTouchQuote_Click);
					this.menuItemTouchQuote = null;
				}
			}
			// Search teardown. Its fields are set only if InitializeSearchMenu ran on the previous
			// build, which happens when neither HideSearchMenu nor vendor mode applied.
			if(mnuSearch != null)
			{
				mnuSearch = null;
				if(mnuQuickFind != null)
				{
					mnuQuickFind.Click -= new EventHandler( this.mnuQuickFind_Click );
					mnuQuickFind = null;
				}
				if(mnuFindQuote != null)
				{
					mnuFindQuote.Click -= new EventHandler(mnuFindQuote_Click);
					mnuFindQuote = null;
				}
				if(mnuFindCustomer != null)
				{
					// The handler name differs from the field name. The -= must follow the handler
					// that was attached, not the field's naming.
					mnuFindCustomer.Click -= findCustomerToolStripMenuItem_Click;
					mnuFindCustomer = null;
				}
				mnuSearchSeparator = null;
				if(mnuSearchOrders != null)
				{
					mnuSearchOrders.Click -= new EventHandler(mnuSearchOrders_Click);
					mnuSearchOrders = null;
				}
				if(mnuPurchaseOrderSearch != null)
				{
					// This handler is also named differently from its field
					// (miPurchaseOrderSearch_Click on mnuPurchaseOrderSearch).
					mnuPurchaseOrderSearch.Click -= new EventHandler(miPurchaseOrderSearch_Click);
					mnuPurchaseOrderSearch = null;
				}
			}
			// Help teardown. It includes the Support submenu holder, whose send and receive file
			// items carry the handlers.
			if(mnuHelp != null)
			{
				mnuHelp = null;
				if(menuItemHelpContents != null)
				{
					menuItemHelpContents.Click -= new EventHandler(menuItemHelpContents_Click);
					menuItemHelpContents = null;
				}
				if(menuItemHelpIndex != null)
				{
					menuItemHelpIndex.Click -= new EventHandler(menuItemHelpIndex_Click);
					menuItemHelpIndex = null;
				}
				if(menuItemHelpSearch != null)
				{
					menuItemHelpSearch.Click -= new EventHandler(menuItemHelpSearch_Click);
					menuItemHelpSearch = null;
				}
				if (customHelpToolStripMenuItem != null)
				{
					customHelpToolStripMenuItem.Click -= menuItemCustomHelp_Click;
					customHelpToolStripMenuItem = null;
				}
				if(menuItemSupport != null)
				{
					menuItemSupport = null;
					if(menuItemSendFiles != null)
					{
						menuItemSendFiles.Click -= new EventHandler( menuItemSendFiles_Click );
						menuItemSendFiles = null;
					}
					if(menuItemReceiveFiles != null)
					{
						menuItemReceiveFiles.Click -= new EventHandler( menuItemReceiveFiles_Click );
						menuItemReceiveFiles = null;
					}
				}

				// This is a separator, so it is only nulled.
				sepHelpMenu1 = null;

				if(menuItemAbout != null)
				{
					menuItemAbout.Click -= new EventHandler(menuItemAbout_Click);
					menuItemAbout = null;
				}
			}
		}

		/// <summary>
		/// Builds the main menu. IsFirstBuild is true for the initial build; false means the strip
		/// already holds menus that must be removed first. The visible top-level menus depend on
		/// the current user's security and on vendor mode, so calling this again after either
		/// changes produces a different set of menus.
		/// </summary>
		private void BuildMenus(bool IsFirstBuild)
		{
			// Layout of the strip is suspended while items are removed and added, so it is not
			// recomputed after every change.
			mainMenu1.SuspendLayout();
			// Only later builds tear down. On those calls, the old items are removed and their
			// handlers detached before any initializer runs.
			if(!IsFirstBuild)
			{
				this.ClearExistingMenus();
			}

			// The File menu has no security check and is built on every call.
			InitializeFileMenu();

			// ValidateSecurity returning true here means the hide setting applies. For example, a
			// user for whom "HideToolsMenu" validates gets no Tools menu, and after a rebuild
			// mnuTools stays null.
			if(!this.AppObject.User.ValidateSecurity("HideToolsMenu"))
			{
				this.InitializeToolsMenu();
			}

			// Search needs both conditions. In vendor mode it is left out even when the user's
			// security would allow it.
			if(!this.AppObject.User.ValidateSecurity("HideSearchMenu") && !this.AppObject.VendorMode)
			{
				this.InitializeSearchMenu();
			}

			if(!this.AppObject.User.ValidateSecurity("HideHelpMenu"))
			{
				this.InitializeHelpMenu();
			}

			// Only drop-downs that were built in this call are resumed. Example: the Tools menu
			// was built last time but "HideToolsMenu" now validates. ClearExistingMenus nulled
			// mnuTools, InitializeToolsMenu was skipped, so this check passes over Tools and only
			// File, Search and Help, where built, are laid out.
			if(mnuFile != null)
			{
				mnuFile.DropDown.ResumeLayout();
				mnuFile.DropDown.PerformLayout();
			}
			if(mnuTools != null)
			{
				mnuTools.DropDown.ResumeLayout();
				mnuTools.DropDown.PerformLayout();
			}
			if(mnuSearch != null)
			{
				mnuSearch.DropDown.ResumeLayout();
				mnuSearch.DropDown.PerformLayout();
			}
			if(mnuHelp != null)
			{
				mnuHelp.DropDown.ResumeLayout();
				mnuHelp.DropDown.PerformLayout();
			}
			// Passing false to ResumeLayout ends the suspension without an immediate layout. The
			// explicit PerformLayout that follows then lays out the strip once, with all top-level
			// menus already in place.
			mainMenu1.ResumeLayout(false);
			mainMenu1.PerformLayout();
		}
	}
}
