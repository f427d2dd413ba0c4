/*
 * Builds the main window's File menu at run time, choosing each entry from the current user's
 * security rights checked through AppObject.User and from flags in AppObject.AppConfig.
 * InitializeFileMenu first works out two role flags, then appends groups to mnuFile in display
 * order: the New and Edit submenus, the close and save entries, import/export, credit, print and
 * exit. It finally adds mnuFile to mainMenu1. Each item it creates is stored in a field of the
 * form, and clickable entries are wired to handlers elsewhere on the form; fields for entries
 * whose condition fails are left unassigned by this method.
 */
#region

using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using WeltaRia.CenterpointResources;

#endregion

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Because &amp;&amp; binds tighter than ||, the AppConfig null check only guards the
        /// contractor-setting test. For example, a user without CPCUser or CorporateAccountUser,
        /// with a non-null AppConfig and holding the ContractorSecuritySetting right, gets isDealer
        /// = true. That makes enableAddEditMenuItems false, so neither New Contact nor the Edit
        /// submenu is built.
        /// </summary>
        private void InitializeFileMenu()
        {
            bool isDealer = AppObject.User.ValidateSecurity("CPCUser") ||
                            AppObject.User.ValidateSecurity("CorporateAccountUser") ||
                            AppObject.AppConfig != null &&
                            AppObject.User.ValidateSecurity(AppObject.AppConfig.ContractorSecuritySetting);

            // Contact add and edit entries need three things: the user lacks
            // DisableAddEditContacts, the user is not a dealer by the rule above, and the
            // configuration is not a dealer system. This one flag gates both the New Contact item
            // and the whole Edit submenu further down.
            bool enableAddEditMenuItems = !AppObject.User.ValidateSecurity("DisableAddEditContacts") &&
                                          !isDealer && !AppObject.AppConfig.DealerSystem;

            mnuFile = new ToolStripMenuItem();
            // Layout of the drop-down is suspended so that the many items added below do not each
            // force a layout pass.
            mnuFile.DropDown.SuspendLayout();
            mnuFile.Name = "mnuFile";
            mnuFile.Size = new Size(37, 20);
            mnuFile.Text = CenterpointResources.Strings.MenuNameFile;
            // The handler is attached to the File item itself and runs each time its drop-down is
            // about to open.
            mnuFile.DropDownOpening += mnuFile_DropDownOpening;

            // In vendor mode the whole New submenu, with all its children, is skipped.
            if (!AppObject.VendorMode)
            {
                mnuNew = new ToolStripMenuItem();
                mnuNew.Name = "mnuNew";
                mnuNew.Size = new Size(175, 22);
                mnuNew.Text = CenterpointResources.Strings.MenuNameFileNew;

                // mnuNew is still added to the File menu at the end of this block even if none of
                // the conditions below adds a child to it.
                if (enableAddEditMenuItems)
                {
                    mnuNewContact = new ToolStripMenuItem();
                    mnuNewContact.Name = "mnuNewContact";
                    mnuNewContact.Size = new Size(125, 22);
                    // A non-empty configured contact name replaces the resource caption; a null or
                    // empty one falls back to the resource string.
                    mnuNewContact.Text = string.IsNullOrEmpty(AppObject.AppConfig.SystemNameContactSingular) ? CenterpointResources.Strings.MenuNameNewContact : AppObject.AppConfig.SystemNameContactSingular;
                    mnuNewContact.Click += mnuNewContact_Click;
                    mnuNew.DropDownItems.Add(mnuNewContact);
                }

                // New Project appears only when all three hold: grid-based project trees are off
                // in the configuration, the user lacks the UseGridBasedProjectTree right, and the
                // configuration does not hide the item.
                if (!AppObject.AppConfig.UseGridBasedProjectTree && !AppObject.User.ValidateSecurity("UseGridBasedProjectTree") &&
                    !AppObject.AppConfig.HideFileNewProjectMenuItem)
                {
                    mnuNewProject = new ToolStripMenuItem();
                    mnuNewProject.Name = "mnuNewProject";
                    mnuNewProject.Size = new Size(125, 22);
                    mnuNewProject.Text = CenterpointResources.Strings.MenuNameNewProject;
                    mnuNewProject.Click += mnuNewProject_Click;
                    mnuNew.DropDownItems.Add(mnuNewProject);
                }

                // The CannotEditQuotes right removes both New Quote and New PO, since both sit
                // inside this block.
                if (!AppObject.User.ValidateSecurity("CannotEditQuotes"))
                {
                    // With NewQuoteContactDriven on, only manufacturer users get the New Quote
                    // item; with it off, every user reaching this point does.
                    if (!AppObject.AppConfig.NewQuoteContactDriven || AppObject.User.Manufacturer)
                    {
                        menuItemFileNewQuote = new ToolStripMenuItem();
                        menuItemFileNewQuote.Name = "menuItemFileNewQuote";
                        menuItemFileNewQuote.Size = new Size(125, 22);
                        // The resource caption is used as a format string, and the configured
                        // capitalised singular quote name is filled into it.
                        menuItemFileNewQuote.Text = string.Format(CenterpointResources.Strings.MenuNameNewQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                        menuItemFileNewQuote.Click += menuItemFileNewQuote_Click;
                        // With DisableNewQuote the item is still created and added to the submenu,
                        // but it is both disabled and hidden.
                        menuItemFileNewQuote.Enabled = !AppObject.User.ValidateSecurity("DisableNewQuote");
                        menuItemFileNewQuote.Visible = !AppObject.User.ValidateSecurity("DisableNewQuote");
                        mnuNew.DropDownItems.Add(menuItemFileNewQuote);
                    }

                    // A PO entry needs PO functionality switched on in the configuration. It also
                    // needs the user to be a manufacturer or hold either the DisplayPOLineItems or
                    // the DisplayPOLineItemsAdmin right.
                    if (AppObject.AppConfig.EnablePOFunctionality)
                    {
                        if (AppObject.User.Manufacturer || AppObject.User.ValidateSecurity("DisplayPOLineItems") || AppObject.User.ValidateSecurity("DisplayPOLineItemsAdmin"))
                        {
                            menuItemFileNewPO = new ToolStripMenuItem();
                            menuItemFileNewPO.Name = "menuItemFileNewPO";
                            menuItemFileNewPO.Size = new Size(125, 22);
                            menuItemFileNewPO.Text = CenterpointResources.Strings.MenuNameNewPO;
                            menuItemFileNewPO.Click += FileNewPOMenuItem_Click;
                            mnuNew.DropDownItems.Add(menuItemFileNewPO);
                        }
                    }
                }

                mnuFile.DropDownItems.Add(mnuNew);
            }

            // The Edit submenu holds only the contact editor, so it exists under the same
            // condition as New Contact.
            if (enableAddEditMenuItems)
            {
                menuItemEditContact = new ToolStripMenuItem();
                menuItemEditContact.Name = "menuItemEditContact";
                menuItemEditContact.Size = new Size(116, 22);
                // The caption falls back to the resource string in the same way as the New Contact
                // caption.
                menuItemEditContact.Text = string.IsNullOrEmpty(AppObject.AppConfig.SystemNameContactSingular) ? CenterpointResources.Strings.MenuNameEditContact : AppObject.AppConfig.SystemNameContactSingular;
                menuItemEditContact.Click += menuItemEditContact_Click;

                menuItemEdit = new ToolStripMenuItem();
                menuItemEdit.DropDownItems.AddRange(new ToolStripItem[] { menuItemEditContact});
                menuItemEdit.Name = "menuItemEdit";
                menuItemEdit.Size = new Size(175, 22);
                menuItemEdit.Text = CenterpointResources.Strings.MenuNameFileEdit;

                mnuFile.DropDownItems.Add(menuItemEdit);
            }

            // The three close entries that follow are added for every user and configuration, with
            // no security check.
            mnuCloseQuote = new ToolStripMenuItem();
            mnuCloseQuote.Name = "mnuCloseQuote";
            mnuCloseQuote.Size = new Size(175, 22);
            // The caption is formatted with the singular quote name, while Close All below uses
            // the plural name.
            mnuCloseQuote.Text = string.Format(CenterpointResources.Strings.MenuNameCloseQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            mnuCloseQuote.Click += mnuCloseQuote_Click;
            mnuFile.DropDownItems.Add(mnuCloseQuote);

            closeAllButToolStripMenuItem = new ToolStripMenuItem();
            closeAllButToolStripMenuItem.Name = "closeAllButToolStripMenuItem";
            closeAllButToolStripMenuItem.Size = new Size(175, 22);
            closeAllButToolStripMenuItem.Text = CenterpointResources.Strings.MenuNameCloseAllButThis;
            closeAllButToolStripMenuItem.Click += closeAllButToolStripMenuItem_Click;
            mnuFile.DropDownItems.Add(closeAllButToolStripMenuItem);

            closeAllToolStripMenuItem = new ToolStripMenuItem();
            closeAllToolStripMenuItem.Name = "closeAllToolStripMenuItem";
            closeAllToolStripMenuItem.Size = new Size(175, 22);
            closeAllToolStripMenuItem.Text = string.Format(CenterpointResources.Strings.MenuNameCloseAllQuotes, AppObject.AppConfig.SystemNameRetailQuotePluralCaps);
            closeAllToolStripMenuItem.Click += closeAllToolStripMenuItem_Click;
            mnuFile.DropDownItems.Add(closeAllToolStripMenuItem);

            sepFileMenu1 = new ToolStripSeparator();
            sepFileMenu1.Name = "sepFileMenu1";
            sepFileMenu1.Size = new Size(172, 6);

            mnuFile.DropDownItems.Add(sepFileMenu1);

            mnuSaveQuote = new ToolStripMenuItem();
            mnuSaveQuote.Name = "mnuSaveQuote";
            mnuSaveQuote.Size = new Size(175, 22);
            mnuSaveQuote.Text = string.Format(CenterpointResources.Strings.MenuNameSaveQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            mnuSaveQuote.Click += mnuSaveQuote_Click;
            mnuFile.DropDownItems.Add(mnuSaveQuote);

            // Save All is the only save entry the configuration can hide; Save Quote above is
            // always present.
            if (!AppObject.AppConfig.HideSaveAllQuotesFileMenuItem )
            {
                saveAllToolStripMenuItem = new ToolStripMenuItem();
                saveAllToolStripMenuItem.Name = "saveAllToolStripMenuItem";
                saveAllToolStripMenuItem.Size = new Size(175, 22);
                saveAllToolStripMenuItem.Text = string.Format(CenterpointResources.Strings.MenuNameSaveAllQuotes, AppObject.AppConfig.SystemNameRetailQuotePluralCaps);
                saveAllToolStripMenuItem.Click += saveAllToolStripMenuItem_Click;
                mnuFile.DropDownItems.Add(saveAllToolStripMenuItem);
            }
            // This separator is added unconditionally, before the code knows whether any import or
            // export entry will follow.
            menuItemImportSeperator = new ToolStripSeparator();
            menuItemImportSeperator.Name = "menuItemImportSeperator";
            menuItemImportSeperator.Size = new Size(172, 6);

            mnuFile.DropDownItems.Add(menuItemImportSeperator);

            // The flag records whether any import, integration-export or export entry was added.
            // The closing separator is only placed after at least one of them. For example, with
            // AllowImportExportOnQuotes off and DealerXMLExport off the flag stays false, and the
            // only separator in this region is the one above.
            bool fAddImportExportSeperator = false;
            
            // Import needs import/export enabled in the configuration and is suppressed in vendor
            // mode.
            if (AppObject.AppConfig.AllowImportExportOnQuotes && !AppObject.VendorMode)
            {
                //adding menu item for import quote
                menuItemImportQuote = new ToolStripMenuItem();
                menuItemImportQuote.Name = "menuItemImportQuote";
                menuItemImportQuote.Size = new Size(175, 22);
                menuItemImportQuote.Text = CenterpointResources.Strings.MenuNameImportQuote;
                menuItemImportQuote.Click += menuItemImportQuote_Click;
                mnuFile.DropDownItems.Add(menuItemImportQuote);
                fAddImportExportSeperator = true;
            }


            if (AppObject.AppConfig.DealerXMLExport)
            {
                // The integration export submenu is built when DealerXMLExport.HaveInputXML()
                // returns true or when the form's fIsManufacturer flag is set. Once built, it
                // always carries the four file and clipboard variants.
                if (DealerXMLExport.HaveInputXML() || fIsManufacturer)
                {
                    //adding menu item for integration export
                    menuItemIntegrationExport = new ToolStripMenuItem();
                    menuItemIntegrationExport.Name = "menuItemIntegrationExport";
                    menuItemIntegrationExport.Size = new Size(175, 22);
                    menuItemIntegrationExport.Text = CenterpointResources.Strings.MenuNameFileIntegrationExport;
                    ////adding submenu items to the integration export menu item
                    mnuIntegrationExportToFile = new ToolStripMenuItem();
                    mnuIntegrationExportToFile.Name = "mnuIntegrationExportToFile";
                    mnuIntegrationExportToFile.Size = new Size(218, 22);
                    mnuIntegrationExportToFile.Text = CenterpointResources.Strings.MenuNameIntegrationExportToFile;
                    mnuIntegrationExportToFile.Click += mnuIntegrationExportToFile_Click;
                    // Submenu children are attached to the parent item before the parent is added
                    // to the File menu.
                    menuItemIntegrationExport.DropDownItems.Add(mnuIntegrationExportToFile);

                    mnuIntegrationExportToFileNoImages = new ToolStripMenuItem();
                    mnuIntegrationExportToFileNoImages.Name = "mnuIntegrationExportToFileNoImages";
                    mnuIntegrationExportToFileNoImages.Size = new Size(218, 22);
                    mnuIntegrationExportToFileNoImages.Text = CenterpointResources.Strings.MenuNameIntegrationExportToFileNoImages;
                    mnuIntegrationExportToFileNoImages.Click += mnuIntegrationExportToFileNoImages_Click;
                    menuItemIntegrationExport.DropDownItems.Add(mnuIntegrationExportToFileNoImages);

                    mnuIntegrationExportToClipboard = new ToolStripMenuItem();
                    mnuIntegrationExportToClipboard.Name = "mnuIntegrationExportToClipboard";
                    mnuIntegrationExportToClipboard.Size = new Size(218, 22);
                    mnuIntegrationExportToClipboard.Text = CenterpointResources.Strings.MenuNameIntegrationExportToClipboard;
                    mnuIntegrationExportToClipboard.Click += mnuIntegrationExportToClipboard_Click;
                    menuItemIntegrationExport.DropDownItems.Add(mnuIntegrationExportToClipboard);

                    mnuIntegrationExportToClipboardNoImages = new ToolStripMenuItem();
                    mnuIntegrationExportToClipboardNoImages.Name = "mnuIntegrationExportToClipboardNoImages";
                    mnuIntegrationExportToClipboardNoImages.Size = new Size(218, 22);
                    mnuIntegrationExportToClipboardNoImages.Text = CenterpointResources.Strings.MenuNameIntegrationExportToClipboardNoImages;
                    mnuIntegrationExportToClipboardNoImages.Click += mnuIntegrationExportToClipboardNoImages_Click;
                    menuItemIntegrationExport.DropDownItems.Add(mnuIntegrationExportToClipboardNoImages);

                    // Only manufacturers get the extra entry for choosing which fields are
                    // exported.
                    if (fIsManufacturer)
                    {
                        menuItemChooseExportFields = new ToolStripMenuItem();
                        menuItemChooseExportFields.Name = "menuItemChooseExportFields";
                        menuItemChooseExportFields.Size = new Size(218, 22);
                        menuItemChooseExportFields.Text = CenterpointResources.Strings.MenuNameIntegrationExportChooseExportFields;
                        menuItemChooseExportFields.Click += menuItemChooseExportFields_Click;
                        menuItemIntegrationExport.DropDownItems.Add(menuItemChooseExportFields);
                    }

                    mnuFile.DropDownItems.Add(menuItemIntegrationExport);
                    fAddImportExportSeperator = true;
                }
            }

            // Export is controlled by the same configuration flag as Import, but it does not check
            // vendor mode. It is instead removed by the HideExportMenu right.
            if (AppObject.AppConfig.AllowImportExportOnQuotes && !AppObject.User.ValidateSecurity("HideExportMenu"))
            {
                //adding menu item for export quote
                menuItemExportQuote = new ToolStripMenuItem();
                menuItemExportQuote.Name = "menuItemExportQuote";
                menuItemExportQuote.Size = new Size(175, 22);
                menuItemExportQuote.Text = CenterpointResources.Strings.MenuNameFileExportQuote;

                menuItemExportQuoteToFile = new ToolStripMenuItem();
                menuItemExportQuoteToFile.Name = "menuItemExportQuoteToFile";
                menuItemExportQuoteToFile.Size = new Size(218, 22);
                menuItemExportQuoteToFile.Text = CenterpointResources.Strings.MenuNameExportQuoteToFile;
                menuItemExportQuoteToFile.Click += menuItemExportQuoteToFile_Click;
                menuItemExportQuote.DropDownItems.Add(menuItemExportQuoteToFile);

                menuItemExportQuoteToFileNoImages = new ToolStripMenuItem();
                menuItemExportQuoteToFileNoImages.Name = "menuItemExportQuoteToFileNoImages";
                menuItemExportQuoteToFileNoImages.Size = new Size(218, 22);
                menuItemExportQuoteToFileNoImages.Text =  CenterpointResources.Strings.MenuNameExportQuoteToFileNoImages;
                menuItemExportQuoteToFileNoImages.Click += menuItemExportQuoteToFileNoImages_Click;
                menuItemExportQuote.DropDownItems.Add(menuItemExportQuoteToFileNoImages);

                
                // HideExportQuoteToClipboard removes only the two clipboard variants; the two file
                // variants stay in the Export submenu.
                if (!AppObject.User.ValidateSecurity("HideExportQuoteToClipboard"))
                {
                    menuItemExportQuoteToClipBoard = new ToolStripMenuItem();
                    menuItemExportQuoteToClipBoard.Name = "menuItemExportQuoteToClipBoard";
                    menuItemExportQuoteToClipBoard.Size = new Size(218, 22);
                    menuItemExportQuoteToClipBoard.Text = CenterpointResources.Strings.MenuNameExportQuoteToClipboard;
                    menuItemExportQuoteToClipBoard.Click += menuItemExportQuoteToClipboard_Click;
                    menuItemExportQuote.DropDownItems.Add(menuItemExportQuoteToClipBoard);

                    menuItemExportQuoteToClipBoardNoImages = new ToolStripMenuItem();
                    menuItemExportQuoteToClipBoardNoImages.Name = "menuItemExportQuoteToClipBoardNoImages";
                    menuItemExportQuoteToClipBoardNoImages.Size = new Size(218, 22);
                    menuItemExportQuoteToClipBoardNoImages.Text = CenterpointResources.Strings.MenuNameExportQuoteToClipboardNoImages;
                    menuItemExportQuoteToClipBoardNoImages.Click += menuItemExportQuoteToClipboardNoImages_Click;
                    menuItemExportQuote.DropDownItems.Add(menuItemExportQuoteToClipBoardNoImages);
                }

                mnuFile.DropDownItems.Add(menuItemExportQuote);
                fAddImportExportSeperator = true;
            }

            // A separator is added here only when the flag was set above, so it closes the
            // import/export group.
            if (fAddImportExportSeperator)
            {
                menuItemExportSeperator = new ToolStripSeparator();
                menuItemExportSeperator.Name = "menuItemExportSeperator";
                menuItemExportSeperator.Size = new Size(172, 6);
                mnuFile.DropDownItems.Add(menuItemExportSeperator);
            }

            // The credit entry and its own trailing separator appear together. They need
            // non-vendor mode, the ShowCustomCreditMenuItem configuration flag, and the
            // CreateCreditMemo right.
            if (!AppObject.VendorMode && AppObject.AppConfig.ShowCustomCreditMenuItem && AppObject.User.ValidateSecurity("CreateCreditMemo"))
            {
                //adding a credit memo menu item
                menuItemCredit = new ToolStripMenuItem();
                menuItemCredit.Name = "menuItemCredit";
                menuItemCredit.Size = new Size(175, 22);
                menuItemCredit.Text = CenterpointResources.Strings.MenuNameCredit;
                menuItemCredit.Click += menuItemCredit_Click;
                mnuFile.DropDownItems.Add(menuItemCredit);
                sepFileMenu2 = new ToolStripSeparator();
                sepFileMenu2.Name = "sepFileMenu2";
                sepFileMenu2.Size = new Size(172, 6);
                mnuFile.DropDownItems.Add(sepFileMenu2);
            }

            mnuPrintReport = new ToolStripMenuItem();
            mnuPrintReport.Name = "mnuPrintReport";
            mnuPrintReport.Size = new Size(175, 22);
            mnuPrintReport.Text = AppObject.AppConfig.PrintButtonCaption;
            // The caption is taken from the toolbar print button's text, with each occurrence of
            // "Quote" replaced by the configured singular name. For example, a button text of
            // "Print Quote" with the name "Estimate" gives "Print Estimate".
            mnuPrintReport.Text = toolBarButtonPrint.Text.Replace("Quote", AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            // The menu entry shares the OnPrintQuote handler, so it does the same work as the
            // toolbar print action.
            mnuPrintReport.Click += OnPrintQuote;
            mnuFile.DropDownItems.Add(mnuPrintReport);

            // The final separator and the Exit entry are added for every user, so every File menu
            // ends with them.
            sepFileMenu3 = new ToolStripSeparator();
            sepFileMenu3.Name = "sepFileMenu3";
            sepFileMenu3.Size = new Size(172, 6);
            mnuFile.DropDownItems.Add(sepFileMenu3);
            mnuExit = new ToolStripMenuItem();
            mnuExit.Name = "mnuExit";
            mnuExit.Size = new Size(175, 22);
            mnuExit.Text = CenterpointResources.Strings.MenuNameExit;
            mnuExit.Click += FileExit_Click;
            mnuFile.DropDownItems.Add(mnuExit);
            // mnuFile is appended to mainMenu1 only after all its children are in place, so the
            // finished menu is added to the strip in one step.
            mainMenu1.Items.Add(mnuFile);
        }
    }
}
