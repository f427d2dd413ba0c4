/*
 * Builds the Tools drop-down of the main menu for the current session, deciding entry by entry
 * from the application configuration, the user's security rights, manufacturer versus dealer
 * status, vendor mode, local mode and network availability. InitializeToolsMenu runs as one
 * straight sequence: each block creates a ToolStripMenuItem, stores it in a form field, wires its
 * Click handler and appends it to mnuTools, so the order of the blocks is the order of the
 * drop-down. Some entries are nested under a parent built in the same block, and several catalog
 * entries move under the Catalog Management Tool when that parent was created earlier. Options
 * supplied by the programming points come last, and only then is mnuTools added to mainMenu1.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO.Compression;
using System.Runtime.Remoting;
using System.Windows.Forms;

using ZALDETIA.Contacts;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;

using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        #region Tools Menu

        /// <summary>
        /// Initializes Tools Menu
        /// </summary>
        private void InitializeToolsMenu()
        {
            // Form mnuTools
            this.mnuTools = new ToolStripMenuItem();
            // Layout of the drop-down is suspended before dozens of entries are added, so each Add
            // below does not trigger its own layout pass of the drop-down.
            this.mnuTools.DropDown.SuspendLayout();
            this.mnuTools.Name = "mnuTools";
            // The top-level Tools entry is 48 by 20. Its direct children use a width of 245 and
            // height 22, nested children use narrower widths such as 222, 199, 198, 195, 185, 173,
            // 168, 161 or 157, and separators use 242 by 6. A new entry should follow the width
            // used at its level.
            this.mnuTools.Size = new System.Drawing.Size(48, 20);
            this.mnuTools.Text = Strings.MenuNameTools;

            // Form mnuUserPreferences
            if(!AppObject.AppConfig.HideUserPreferences)
            {
                // The preferences entry appears unless HideUserPreferences is set. Every entry
                // below follows the same create, name, size, text, click, add sequence. Each field
                // such as mnuUserPreferences is assigned only when its condition holds, so any
                // other code that reads these fields must allow them to be unset.
                this.mnuUserPreferences = new ToolStripMenuItem();
                this.mnuUserPreferences.Name = "mnuUserPreferences";
                this.mnuUserPreferences.Size = new System.Drawing.Size(245, 22);
                this.mnuUserPreferences.Text = Strings.MenuNameUserPreferences;
                this.mnuUserPreferences.Click += new System.EventHandler(this.mnuUserPreferences_Click);

                this.mnuTools.DropDownItems.Add(this.mnuUserPreferences);
            }
            // Form menuFavoriteProducts
            if (this.AppObject.AppConfig.EnableMyFavorites)
            {
                this.menuFavoriteProducts = new ToolStripMenuItem();
                this.menuFavoriteProducts.Name = "mnuMyFavorites";
                this.menuFavoriteProducts.Size = new System.Drawing.Size(245, 22);
                // The caption is the configured MyFavoritesName with an ellipsis appended. For
                // example, a name of "Favorites" is shown as "Favorites...".
                this.menuFavoriteProducts.Text = this.AppObject.AppConfig.MyFavoritesName + "...";
                this.menuFavoriteProducts.Click += new System.EventHandler(this.menuFavoriteProducts_Click);

                this.mnuTools.DropDownItems.Add(this.menuFavoriteProducts);
            }

            // Form mnuMessageManagement
            if(!AppObject.VendorMode)
            {
                // Vendor mode hides message management. The same VendorMode check also removes
                // upload quotes, product knowledge management, quote import/export, the vendors
                // submenu, stock units and product knowledge testing further down.
                this.mnuMessageManagement = new ToolStripMenuItem();
                this.mnuMessageManagement.Name = "mnuMessageManagement";
                this.mnuMessageManagement.Size = new System.Drawing.Size(245, 22);
                this.mnuMessageManagement.Text = Strings.MenuNameMessageManagement;
                this.mnuMessageManagement.Click += new System.EventHandler(this.mnuMessageManagement_Click);

                this.mnuTools.DropDownItems.Add(this.mnuMessageManagement);
            }

            // Form menuItemExportManagement - only enable if the feature is enabled in the appObject and they are a dealer (not a manufacturer - this is legacy functionality)
            if(AppObject.AppConfig.ExportManagement && (!fIsManufacturer && AppObject.User.ValidateSecurity("DealerIntegration")))
            {
                // Three conditions must all hold: the ExportManagement feature flag, a
                // non-manufacturer session and the DealerIntegration right. Because &&
                // short-circuits, ValidateSecurity is reached only for dealers who already have
                // the feature enabled.
                this.menuItemExportManagement = new ToolStripMenuItem();
                this.menuItemExportManagement.Name = "menuItemExportManagement";
                this.menuItemExportManagement.Size = new System.Drawing.Size(245, 22);
                this.menuItemExportManagement.Text = Strings.MenuNameExportManagement;
                this.menuItemExportManagement.Click += new System.EventHandler(this.menuItemExportManagement_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemExportManagement);
                // The ExportManager instance is created together with the menu entry and receives
                // the same AppObject.
                this.em = new ExportManager(this.AppObject);
            }
            else
            {
                // Clearing em here keeps it in step with the menu: it is non-null only when the
                // export entry was added, so code that reads em must handle null whenever the
                // entry is absent.
                this.em = null;
            }
            // Upload Quotes menu item
            if (!fIsManufacturer && !AppObject.VendorMode)
            {
                // Upload quotes is for dealers outside vendor mode only. A manufacturer never sees
                // it, and neither does a dealer running in vendor mode.
                this.mnuUploadQuotes = new ToolStripMenuItem();
                this.mnuUploadQuotes.Name = "mnuUploadQuotes";
                this.mnuUploadQuotes.Size = new System.Drawing.Size(245, 22);
                this.mnuUploadQuotes.Text = Strings.MenuNameUploadQuotes;
                this.mnuUploadQuotes.Click += new System.EventHandler(this.mnuUploadQuotes_Click);

                this.mnuTools.DropDownItems.Add(this.mnuUploadQuotes);
            }
            // Form menItemPKManagement
            if(!AppObject.VendorMode)
            {
                // Product knowledge management depends only on vendor mode being off, with no
                // security right or configuration flag.
                this.menuItemPKManagement = new ToolStripMenuItem();
                this.menuItemPKManagement.Name = "menuItemPKManagement";
                this.menuItemPKManagement.Size = new System.Drawing.Size(245, 22);
                this.menuItemPKManagement.Text = Strings.MenuNameProductKnowledgeManagement;
                this.menuItemPKManagement.Click += new System.EventHandler(this.menuItemPKManagement_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemPKManagement);
            }

            // Form menuItemQuoteImportExport
            if(!fIsManufacturer && !AppObject.VendorMode && AppObject.AppConfig.UserImportExport)
            {
                // Quote import/export needs all three conditions: a dealer session, vendor mode
                // off and UserImportExport enabled in configuration.
                this.menuItemQuoteImportExport = new ToolStripMenuItem();
                this.menuItemQuoteImportExport.Name = "menuItemQuoteImportExport";
                this.menuItemQuoteImportExport.Size = new System.Drawing.Size(245, 22);
                this.menuItemQuoteImportExport.Text = Strings.MenuNameQuoteImportExport;
                this.menuItemQuoteImportExport.Click += new System.EventHandler(this.menuItemQuoteImportExport_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemQuoteImportExport);
            }

            // The two EDI imports share the CustomEDIVisible switch but check separate rights,
            // ImportEDI and ImportXMLEDI. A manufacturer skips both rights checks and gets both
            // entries whenever the switch is on. A dealer can get either one, both or neither.
            if(this.AppObject.AppConfig.CustomEDIVisible)
            {
                if(this.fIsManufacturer || this.AppObject.User.ValidateSecurity("ImportEDI"))
                {
                    this.menuImportEDI = new ToolStripMenuItem();
                    this.menuImportEDI.Name = "menuImportEDI";
                    this.menuImportEDI.Size = new System.Drawing.Size(245, 22);
                    this.menuImportEDI.Text = Strings.MenuNameImportEDIItems;
                    this.menuImportEDI.Click += new System.EventHandler(this.menuImportEDI_Click);

                    this.mnuTools.DropDownItems.Add(this.menuImportEDI);
                }
            }
            
            // The same switch is tested again for the XML import. This block comes directly after
            // the plain EDI block, so the two entries stay next to each other in the drop-down.
            if (this.AppObject.AppConfig.CustomEDIVisible)
            {
                if (this.fIsManufacturer || this.AppObject.User.ValidateSecurity("ImportXMLEDI"))
                {
                    this.menuImportXMLEDI = new ToolStripMenuItem();
                    this.menuImportXMLEDI.Name = "menuImportXMLEDI";
                    this.menuImportXMLEDI.Size = new System.Drawing.Size(245, 22);
                    this.menuImportXMLEDI.Text = Strings.MenuNameImportXMLEDIItems;
                    this.menuImportXMLEDI.Click += new System.EventHandler(this.menuImportXMLEDI_Click);

                    this.mnuTools.DropDownItems.Add(this.menuImportXMLEDI);
                }
            }

            // Form menuItemCentralContacts
            if(AppObject.User.ValidateSecurity("CentralizedContacts"))
            {
                // Centralized contacts depends only on the CentralizedContacts right, with no
                // manufacturer, vendor-mode or configuration condition.
                this.menuItemCentralContacts = new ToolStripMenuItem();
                this.menuItemCentralContacts.Name = "menuItemCentralContacts";
                this.menuItemCentralContacts.Size = new System.Drawing.Size(245, 22);
                this.menuItemCentralContacts.Text = Strings.MenuNameCentralizedContacts;
                this.menuItemCentralContacts.Click += new System.EventHandler(this.menuItemCentralContacts_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemCentralContacts);
            }

            #region SpecialOrder Menu Items

            // Custom Items is offered to manufacturers only when special orders are on and the
            // custom process workflow is off. With that workflow on, this block is skipped, and
            // the workflow submenu below may instead add CustomProcessWorkFlowMenuItem, which
            // needs the same Engineer right.
            if ( !AppObject.AppConfig.EnableCustomProcessWF && AppObject.AppConfig.SpecialOrder && fIsManufacturer )
            {
                // spoMfrUser records whether the current user is listed on the first custom
                // process step. It stays null unless SpecialOrderAllowCustomItemsBySetup is set
                // and the lookup below succeeds.
                CustomProcessUser spoMfrUser = null;
                if ( AppObject.AppConfig.SpecialOrderAllowCustomItemsBySetup )
                {//get first step user
                    CustomProcessConfiguration customProcessConfig = null;
                    // Two configuration shapes are read. The dynamic-status form is built with the
                    // arguments null and true and its steps are cast to CustomProcessStepDynamic.
                    // The default form uses the parameterless constructor and its steps are cast
                    // to CustomProcessStep. Each cast must match the constructor used.
                    if ( AppObject.AppConfig.UseDynamicSpecialOrderStatus )
                    {
                        customProcessConfig = new CustomProcessConfiguration(null,true);
                        CustomProcessStepDynamic step = null;
                        try
                        {
                            // Only the step at index 0 is consulted, and its Users collection is
                            // indexed by the current user name, so users assigned only to later
                            // steps do not qualify here.
                            step = ( CustomProcessStepDynamic )customProcessConfig.Steps.GetByIndex( 0 ); //one config
                            // Any exception in this lookup, such as a failed cast or a missing
                            // step at index 0, is swallowed by the empty catch. spoMfrUser then
                            // stays null, and the decision falls through to the Engineer right
                            // below.
                            if ( step != null )
                                spoMfrUser = ( CustomProcessUser )step.Users[ this.AppObject.User.UserName ];
                        }
                        catch
                        {//nothing to do
                        }
                        
                    }
                    else
                    {
                        // This is the same first-step lookup for the non-dynamic configuration. A
                        // failure here likewise leaves spoMfrUser null without interrupting menu
                        // construction.
                        customProcessConfig = new CustomProcessConfiguration();
                        CustomProcessStep step = null;

                        try
                        {
                            step = ( CustomProcessStep )customProcessConfig.Steps.GetByIndex( 0 ); //one config
                            if ( step != null )
                                spoMfrUser = ( CustomProcessUser )step.Users[ this.AppObject.User.UserName ];
                        }
                        catch
                        {//nothing to do
                        }
                    }
                 }
                // Either condition is enough: a first-step user gets the entry without the
                // Engineer right, and an Engineer gets it even when the setup lookup was skipped
                // or failed. For example, with SpecialOrderAllowCustomItemsBySetup off and no
                // Engineer right, spoMfrUser is null, the test is false and no entry is created.
                if ( spoMfrUser != null || AppObject.User.ValidateSecurity( "Engineer" ) )
                {
                    this.menuItemCustomItems = new ToolStripMenuItem();
                    this.menuItemCustomItems.Name = "menuItemCustomItems";
                    this.menuItemCustomItems.Size = new System.Drawing.Size( 245, 22 );
                    this.menuItemCustomItems.Text = Strings.MenuNameCustomItems;
                    // The handler is attached by method group conversion instead of new
                    // EventHandler. Both forms produce the same delegate.
                    this.menuItemCustomItems.Click += menuItemCustomItems_Click;

                    this.mnuTools.DropDownItems.Add( this.menuItemCustomItems );
                }
            }
            #endregion

            // The external admin launcher needs both a configured executable and the
            // LaunchExternalAdminApplication right. A null or empty ExternalAdminExecutable hides
            // it whatever rights the user holds.
            if(!string.IsNullOrEmpty(AppObject.AppConfig.ExternalAdminExecutable) && AppObject.User.ValidateSecurity("LaunchExternalAdminApplication"))
            {
                this.mnuItmToolsAdmin = new System.Windows.Forms.ToolStripMenuItem();
                this.mnuItmToolsAdmin.Name = "mnuItmToolsAdmin";
                this.mnuItmToolsAdmin.Size = new System.Drawing.Size(245, 22);
                // The caption falls back to the resource string when ExternalAdminMenuCaption is
                // null or empty. Otherwise the configured text is shown unchanged.
                this.mnuItmToolsAdmin.Text = string.IsNullOrEmpty(AppObject.AppConfig.ExternalAdminMenuCaption) ? Strings.MenuNameAdmin : AppObject.AppConfig.ExternalAdminMenuCaption;
                this.mnuItmToolsAdmin.Click += new System.EventHandler(this.mnuItmToolsAdmin_Click);

                this.mnuTools.DropDownItems.Add(this.mnuItmToolsAdmin);
            }

            if(fIsManufacturer && AppObject.AppConfig.QuickBooksMerchantServicesIntegration)
            {
                // QuickBooks Merchant Services appears for manufacturers with the integration flag
                // set. No security right is checked.
                this.toolStripMenuItemQBMSIntegration = new ToolStripMenuItem();
                this.toolStripMenuItemQBMSIntegration.Name = "toolStripMenuItemQBMSIntegration";
                this.toolStripMenuItemQBMSIntegration.Size = new System.Drawing.Size(245, 22);
                this.toolStripMenuItemQBMSIntegration.Text = Strings.MenuNameQuickBooksMerchantServices;
                this.toolStripMenuItemQBMSIntegration.Click += new System.EventHandler(this.toolStripMenuItemQBMSIntegration_Click);

                this.mnuTools.DropDownItems.Add(this.toolStripMenuItemQBMSIntegration);
            }

            #region Vendors
            if (!AppObject.VendorMode)
            {
                // The Vendors parent appears when at least one vendor definition exists or the
                // user may maintain vendors. With zero definitions and no MaintainVendors right it
                // is skipped entirely. It has no Click handler and acts only as a container.
                if (this.AppObject.VendorDefinitionList.Count > 0 || AppObject.User.ValidateSecurity("MaintainVendors"))
                {
                    this.toolStripMenuItemVendors = new ToolStripMenuItem();
                    this.toolStripMenuItemVendors.Name = "toolStripMenuItemVendors";
                    this.toolStripMenuItemVendors.Size = new System.Drawing.Size(245, 22);
                    this.toolStripMenuItemVendors.Text = Strings.MenuNameToolsVendors;

                    this.userSettingsToolStripMenuItemVendorUserSettings = new ToolStripMenuItem();
                    this.userSettingsToolStripMenuItemVendorUserSettings.Name = "userSettingsToolStripMenuItemVendorUserSettings";
                    this.userSettingsToolStripMenuItemVendorUserSettings.Size = new System.Drawing.Size(157, 22);
                    this.userSettingsToolStripMenuItemVendorUserSettings.Text = Strings.MenuNameVendorUserSettings;
                    this.userSettingsToolStripMenuItemVendorUserSettings.Click += new System.EventHandler(this.userSettingsToolStripMenuItemVendorUserSettings_Click);

                    // The user settings child is added whenever the parent is built, so the
                    // vendors submenu never opens empty.
                    this.toolStripMenuItemVendors.DropDownItems.Add(this.userSettingsToolStripMenuItemVendorUserSettings);

                    // Vendor settings additionally require manufacturer status along with
                    // MaintainVendors. A dealer therefore sees only user settings under Vendors,
                    // even when holding MaintainVendors.
                    if (fIsManufacturer && AppObject.User.ValidateSecurity("MaintainVendors"))
                    {
                        this.vendorSettingsToolStripMenuItem = new ToolStripMenuItem();
                        this.vendorSettingsToolStripMenuItem.Name = "vendorSettingsToolStripMenuItem";
                        this.vendorSettingsToolStripMenuItem.Size = new System.Drawing.Size(157, 22);
                        this.vendorSettingsToolStripMenuItem.Text = Strings.MenuNameVendorVendorSettings;
                        this.vendorSettingsToolStripMenuItem.Click += new System.EventHandler(this.vendorSettingsToolStripMenuItem_Click);

                        this.toolStripMenuItemVendors.DropDownItems.Add(this.vendorSettingsToolStripMenuItem);
                    }

                    // The parent is added to Tools only after its children, so the submenu is
                    // complete when it enters the drop-down.
                    this.mnuTools.DropDownItems.Add(this.toolStripMenuItemVendors);
                }
            }
            #endregion Vendors

            #region WorkflowQ
            // The workflow queue submenu is built when either workflow system is enabled, the WFQ
            // queue or the custom process workflow.
            if(AppObject.AppConfig.EnableWFQ || AppObject.AppConfig.EnableCustomProcessWF)
            {
                this.toolStripMenuItemWorkflowQ = new ToolStripMenuItem();
                this.toolStripMenuItemWorkflowQ.Name = "toolStripMenuItemWorkflowQ";
                this.toolStripMenuItemWorkflowQ.Size = new System.Drawing.Size(245, 22);
                this.toolStripMenuItemWorkflowQ.Text = Strings.MenuNameToolsWorkflowQueue;
                // Visibility is read from NetworkIsAvailable once, at build time. The entry is
                // still added when hidden, unlike entries whose condition is false, which are
                // never created at all.
                this.toolStripMenuItemWorkflowQ.Visible = AppObject.NetworkIsAvailable;

                this.WorkflowQtoolStripMenuStatus = new ToolStripMenuItem();
                this.WorkflowQtoolStripMenuStatus.Name = "WorkflowQtoolStripMenuStatus";
                this.WorkflowQtoolStripMenuStatus.Size = new System.Drawing.Size(222, 22);
                this.WorkflowQtoolStripMenuStatus.Text = Strings.MenuNameWorkflowQueueStatusSettings;
                // Status settings and group settings are created with Visible false. They sit in
                // the submenu but stay hidden until Visible is set to true.
                this.WorkflowQtoolStripMenuStatus.Visible = false;
                this.WorkflowQtoolStripMenuStatus.Click += new System.EventHandler(this.WorkflowQtoolStripMenuStatus_Click);

                this.toolStripMenuItemWorkflowQ.DropDownItems.Add(this.WorkflowQtoolStripMenuStatus);

                this.WorkflowQtoolStripMenuGroup = new ToolStripMenuItem();
                this.WorkflowQtoolStripMenuGroup.Name = "WorkflowQtoolStripMenuGroup";
                this.WorkflowQtoolStripMenuGroup.Size = new System.Drawing.Size(222, 22);
                this.WorkflowQtoolStripMenuGroup.Text = Strings.MenuNameWorkflowQueueGroupSettings;
                this.WorkflowQtoolStripMenuGroup.Visible = false;
                this.WorkflowQtoolStripMenuGroup.Click += new System.EventHandler(this.WorkflowQtoolStripMenuGroup_Click);

                this.toolStripMenuItemWorkflowQ.DropDownItems.Add(this.WorkflowQtoolStripMenuGroup);

                // Workflow management is tied to EnableWFQ alone, so it is absent when only the
                // custom process workflow is enabled.
                if(AppObject.AppConfig.EnableWFQ)
                {
                    this.WorkflowManagementMenuItem = new ToolStripMenuItem();
                    this.WorkflowManagementMenuItem.Name = "WorkflowManagementMenuItem";
                    this.WorkflowManagementMenuItem.Size = new System.Drawing.Size(222, 22);
                    this.WorkflowManagementMenuItem.Text = Strings.MenuNameWorkflowQueueWorkflowManagement;
                    this.WorkflowManagementMenuItem.Click += new System.EventHandler(this.WorkflowManagementMenuItem_Click);

                    this.toolStripMenuItemWorkflowQ.DropDownItems.Add(this.WorkflowManagementMenuItem);
                }

                // Group management needs manufacturer status plus the WorkflowConfigureWorkflow
                // right.
                if(fIsManufacturer && AppObject.User.ValidateSecurity("WorkflowConfigureWorkflow"))
                {
                    this.GroupManagementMenuItem = new ToolStripMenuItem();
                    this.GroupManagementMenuItem.Name = "GroupManagementMenuItem";
                    this.GroupManagementMenuItem.Size = new System.Drawing.Size(222, 22);
                    this.GroupManagementMenuItem.Text = Strings.MenuNameWorkflowQueueGroupManagement;
                    this.GroupManagementMenuItem.Click += new System.EventHandler(this.GroupManagementMenuItem_Click);

                    this.toolStripMenuItemWorkflowQ.DropDownItems.Add(this.GroupManagementMenuItem);
                }

                // Unavailable dates depends only on the WorkflowSetupUnavailableDates right and is
                // offered to dealers and manufacturers alike.
                if(AppObject.User.ValidateSecurity("WorkflowSetupUnavailableDates"))
                {
                    this.WorkflowUnavailableDatesMenuItem = new ToolStripMenuItem();
                    this.WorkflowUnavailableDatesMenuItem.Name = "WorkflowUnavailableDatesMenuItem";
                    this.WorkflowUnavailableDatesMenuItem.Size = new System.Drawing.Size(222, 22);
                    this.WorkflowUnavailableDatesMenuItem.Text = Strings.MenuNameWorkflowQueueUnavailableDates;
                    this.WorkflowUnavailableDatesMenuItem.Click += new System.EventHandler(this.WorkflowUnavailableDatesMenuItem_Click);

                    this.toolStripMenuItemWorkflowQ.DropDownItems.Add(this.WorkflowUnavailableDatesMenuItem);
                }

                // This block needs manufacturer status, the custom process workflow, special
                // orders and the Engineer right. It complements the Custom Items block above,
                // which requires the workflow to be off. A manufacturer Engineer with SpecialOrder
                // on therefore sees exactly one of the two entries, chosen by
                // EnableCustomProcessWF.
                if (fIsManufacturer && AppObject.AppConfig.EnableCustomProcessWF && AppObject.AppConfig.SpecialOrder && AppObject.User.ValidateSecurity("Engineer"))
                {
                    this.CustomProcessWorkFlowMenuItem = new ToolStripMenuItem();
                    this.CustomProcessWorkFlowMenuItem.Name = "CustomProcessWorkFlowMenuItem";
                    this.CustomProcessWorkFlowMenuItem.Size = new System.Drawing.Size(222, 22);
                    this.CustomProcessWorkFlowMenuItem.Text = Strings.MenuNameWorkflowQueueCustomProcessWorkflow;
                    this.CustomProcessWorkFlowMenuItem.Click += new System.EventHandler(this.CustomProcessWorkFlowMenuItem_Click);

                    this.toolStripMenuItemWorkflowQ.DropDownItems.Add(this.CustomProcessWorkFlowMenuItem);
                }

                // The parent is appended after its children, so the workflow queue follows the
                // vendors entry and precedes installation charges in the drop-down.
                this.mnuTools.DropDownItems.Add(this.toolStripMenuItemWorkflowQ);
            }
            #endregion WorkflowQ

            #region Installation Charges
            if(AppObject.AppConfig.UseLineLevelInstallation)
            {
                // Installation charges are offered only when line-level installation is in use.
                this.toolStripMenuItemInstallationCharges = new ToolStripMenuItem();
                this.toolStripMenuItemInstallationCharges.Name = "toolStripMenuItemInstallationCharges";
                this.toolStripMenuItemInstallationCharges.Size = new System.Drawing.Size(245, 22);
                // The resource text is used as a format string and filled with the configured
                // InstallationChargeLabel, so the caption follows whatever name the configuration
                // gives to installation charges.
                this.toolStripMenuItemInstallationCharges.Text = string.Format(Strings.MenuNameInstallationCharges, AppObject.AppConfig.InstallationChargeLabel);
                // IsShowInstallationCharges() is evaluated once here. The entry is always added
                // when line-level installation is on, and its visibility stays fixed to that
                // result from build time.
                this.toolStripMenuItemInstallationCharges.Visible = this.IsShowInstallationCharges();
                this.toolStripMenuItemInstallationCharges.Click += new System.EventHandler(this.toolStripMenuItemInstallationCharges_Click);

                this.mnuTools.DropDownItems.Add(this.toolStripMenuItemInstallationCharges);
            }
            #endregion Installation Charges

            #region Batch Printing
            if(AppObject.User.ValidateSecurity("BatchPrinting"))
            {
                // Batch printing depends only on the BatchPrinting right.
                this.mnuItmToolsBatchPrinting = new System.Windows.Forms.ToolStripMenuItem();
                this.mnuItmToolsBatchPrinting.Name = "mnuItmToolsBatchPrinting";
                this.mnuItmToolsBatchPrinting.Size = new System.Drawing.Size(245, 22);
                this.mnuItmToolsBatchPrinting.Text = Strings.MenuNameBatchPrinting;
                this.mnuItmToolsBatchPrinting.Click += new System.EventHandler(this.mnuItmToolsBatchPrinting_Click);

                this.mnuTools.DropDownItems.Add(this.mnuItmToolsBatchPrinting);

            }
            #endregion Batch Printing

            #region Manufacturer
            /********************************************************************
             * MANUFACTURER CODE ***********************************************/

            // Separator
            this.sepToolsMenu1 = new ToolStripSeparator();
            // The first separator is added for every user, whatever their role, and marks the
            // start of the manufacturer block. It stays in place even when no manufacturer entry
            // follows it.
            this.sepToolsMenu1.Name = "sepToolsMenu1";
            this.sepToolsMenu1.Size = new System.Drawing.Size(242, 6);
            this.mnuTools.DropDownItems.Add(this.sepToolsMenu1);

            // "Group Security..." Menu Button
            if (fIsManufacturer && AppObject.User.ValidateSecurity("CPGroupSecurity"))
            {
                // Group security needs manufacturer status plus CPGroupSecurity.
                this.menuItemGroupSecurity = new ToolStripMenuItem();
                this.menuItemGroupSecurity.Name = "menuItemGroupSecurity";
                this.menuItemGroupSecurity.Size = new System.Drawing.Size(245, 22);
                this.menuItemGroupSecurity.Text = Strings.MenuNameGroupSecurity;
                this.menuItemGroupSecurity.Click += new System.EventHandler(this.menuItemGroupSecurity_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemGroupSecurity);
            }

            // Custom Setup Charges
            if (fIsManufacturer && AppObject.User.ValidateSecurity("EditCustomSetupCharges"))
            {
                // Custom setup charges needs manufacturer status plus EditCustomSetupCharges.
                this.menuItemCustomSetupCharges = new ToolStripMenuItem();
                this.menuItemCustomSetupCharges.Name = "menuItemCustomSetupCharges";
                this.menuItemCustomSetupCharges.Size = new System.Drawing.Size(245, 22);
                this.menuItemCustomSetupCharges.Text = Strings.MenuNameCustomSetupCharges;
                this.menuItemCustomSetupCharges.Click += new System.EventHandler(this.menuItemCustomSetupCharges_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemCustomSetupCharges);
            }


            // "User Maintenance..." Menu Button
            if (fIsManufacturer || !this.AppObject.User.LocalMode)
            {
                // User maintenance is offered to any manufacturer and to dealers outside local
                // mode. The same test gates client maintenance, change password, the attribute
                // sign-off disclaimer and the second separator.
                this.menuItemUserMangement = new ToolStripMenuItem();
                this.menuItemUserMangement.Name = "menuItemUserMangement";
                this.menuItemUserMangement.Size = new System.Drawing.Size(245, 22);
                this.menuItemUserMangement.Text = Strings.MenuNameUserManagement;
                this.menuItemUserMangement.Click += new System.EventHandler(this.menuItemUserMangement_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemUserMangement);
            }

            // "Client Maintenance..." Menu Button
            bool userClientReadOnly = false;
            // userClientReadOnly becomes true only when every client tab the user could reach is
            // hidden by a right, leaving Client Maintenance with nothing to show. Tabs count only
            // when enabled: preferences with UseClientPreferences, relationships with
            // ClientsCanHaveSubAccounts, and for manufacturer users PK vendors and groupings only
            // when they would have content. Because of short-circuiting, the remote queries
            // ActivePKVendorsExist and HasActiveClientGroupings run only for manufacturer users
            // whose earlier checks all pass.
            if (AppObject.User.ValidateSecurity("HideClientGeneralTab") && AppObject.User.ValidateSecurity("HideClientAddressesTab") && 
                AppObject.User.ValidateSecurity("HideClientPricingTab") && AppObject.User.ValidateSecurity("HideClientCustomTab") &&
                (AppObject.User.ValidateSecurity("HideClientPreferencesTab") || !AppObject.AppConfig.UseClientPreferences) && 
                (AppObject.User.ValidateSecurity("HideClientRelationshipsTab") || !AppObject.AppConfig.ClientsCanHaveSubAccounts) && 
                (!AppObject.User.Manufacturer || ((AppObject.User.ValidateSecurity("HideClientPKVendorsTab") || !AppObject.AppConfig.VendorPKUsesVendorClients || 
                !AppObject.RemoteDataAccessSQL.ActivePKVendorsExist(true)) && 
                    (AppObject.User.ValidateSecurity("HideClientGroupingsTab") || !AppObject.RemoteDataAccessSQL.HasActiveClientGroupings()))))
                userClientReadOnly = true;

            // Example: a user whose User.Manufacturer is false and who holds all six Hide rights
            // for the general, addresses, pricing, custom, preferences and relationships tabs gets
            // userClientReadOnly true. The entry is then hidden even with ManageClients. Losing
            // any one of those Hide rights brings it back when SetupUser or ManageClients is held.
            if ((fIsManufacturer || !this.AppObject.User.LocalMode) && (!userClientReadOnly && 
                (AppObject.User.ValidateSecurity("SetupUser") || AppObject.User.ValidateSecurity("ManageClients"))))
            {
                this.menuItemClientMangement = new ToolStripMenuItem();
                this.menuItemClientMangement.Name = "menuItemClientMangement";
                this.menuItemClientMangement.Size = new System.Drawing.Size(245, 22);
                // The caption is formatted with the singular client name, defaulting to "Client"
                // when SystemNameClientSingular is null or empty. Client groupings, client
                // disclaimers and brand filtering use the same fallback.
                this.menuItemClientMangement.Text = string.Format(Strings.MenuNameClientManagement, string.IsNullOrEmpty(AppObject.AppConfig.SystemNameClientSingular) ? "Client" : AppObject.AppConfig.SystemNameClientSingular);
                this.menuItemClientMangement.Click += new System.EventHandler(this.menuItemClientMangement_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemClientMangement);
            }

            //Pricing Rules & Client Groupings

            bool hasAnyCatalogManagementTools = false;
            // These four flags are computed once and reused twice: to decide whether the Catalog
            // Management Tool parent exists, and to decide each matching child below. Brand
            // filtering also needs UseBrandFilteringByClient, and product version filtering needs
            // EnableProductFilterVersionFilteringRules. For centralized and brand filtering, a
            // view right counts the same as a manage right.
            bool mangeCentralProdFiltering = AppObject.User.ValidateSecurity("ManageCentralizedProductFilterRules") || AppObject.User.ValidateSecurity("ViewCentralizedProductFilterRules");
            bool manageBrandFiltering =     AppObject.AppConfig.UseBrandFilteringByClient && (AppObject.User.ValidateSecurity("ManageBrandFilteringByClient") || AppObject.User.ValidateSecurity("ViewBrandFilteringByClient"));
            bool manageCatalogVerFiltering  = AppObject.User.ValidateSecurity("ManageCatalogVersionFilteringRules");
            bool manageProductVerFiltering  = AppObject.AppConfig.EnableProductFilterVersionFilteringRules && AppObject.User.ValidateSecurity("ManageProductFilterVersionFilteringRules");
            // CAtalog Management tool

            if( AppObject.AppConfig.ShowCatalogManagementTool && fIsManufacturer && ( AppObject.User.ValidateSecurity( "CustomerPriceManagement" ) ||  
                mangeCentralProdFiltering ||
                AppObject.User.ValidateSecurity( "ManageClientGroupings" ) || manageBrandFiltering || manageCatalogVerFiltering || manageProductVerFiltering ))
            {
                // The parent is created when the tool is enabled for a manufacturer holding at
                // least one right that produces a child below. Its caption is the configured
                // CMTApplicationName, and it has no Click handler.
                this.menuCatalogManagementTool = new ToolStripMenuItem();
                this.menuCatalogManagementTool.Name = "menuCatalogManagementTool";
                this.menuCatalogManagementTool.Size = new System.Drawing.Size( 245, 22 );
                this.menuCatalogManagementTool.Text = AppObject.AppConfig.CMTApplicationName;
                mnuTools.DropDownItems.Add( this.menuCatalogManagementTool );
                // The flag is set only after the parent exists and has been added. Every later
                // block that tests this flag relies on menuCatalogManagementTool being assigned
                // whenever the flag is true.
                hasAnyCatalogManagementTools = true;
            }
            if(fIsManufacturer && AppObject.User.ValidateSecurity("ManageClientGroupings"))
            {
                // ManageClientGroupings is also one of the parent's triggers, so whenever
                // ShowCatalogManagementTool is on for a manufacturer, this entry lands in the
                // submenu.
                this.menuItemClientGroupingMangement = new ToolStripMenuItem();
                this.menuItemClientGroupingMangement.Name = "menuItemClientGroupingMangement";
                this.menuItemClientGroupingMangement.Size = new System.Drawing.Size(245, 22);
                this.menuItemClientGroupingMangement.Text = string.Format(Strings.MenuNameClientGroupingManagement, string.IsNullOrEmpty(AppObject.AppConfig.SystemNameClientSingular) ? "Client" : AppObject.AppConfig.SystemNameClientSingular);
                this.menuItemClientGroupingMangement.Click += new System.EventHandler(this.menuItemClientGroupingMangement_Click);

                // This nesting rule is shared by client groupings, customer price management,
                // centralized filtering, version filtering and brand filtering: they go inside the
                // Catalog Management Tool when it exists, otherwise directly on Tools. For
                // example, with ShowCatalogManagementTool off the parent is never created, and all
                // five go straight onto Tools.
                if (hasAnyCatalogManagementTools)
                {
                    menuCatalogManagementTool.DropDownItems.Add(this.menuItemClientGroupingMangement);
                }
                else
                    this.mnuTools.DropDownItems.Add(this.menuItemClientGroupingMangement);
            }

            // "Installer Maintenance..." Menu Button
            if (fIsManufacturer && this.AppObject.AppConfig.ServiceOrderEnabled)
            {
                // Installer maintenance depends on ServiceOrderEnabled for manufacturers. No
                // security right is checked.
                this.menuItemInstaller = new ToolStripMenuItem();
                this.menuItemInstaller.Name = "menuItemInstaller";
                this.menuItemInstaller.Size = new System.Drawing.Size(245, 22);
                this.menuItemInstaller.Text = Strings.MenuNameInstallerManagement;
                this.menuItemInstaller.Click += new System.EventHandler(this.menuItemInstaller_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemInstaller);
            }

            // "Reason Code Maintenance..." Menu Button
            if (fIsManufacturer && AppObject.User.ValidateSecurity("CanEditReasonCodes"))
            {
                // Reason codes need manufacturer status plus CanEditReasonCodes.
                this.miReasonCodes = new ToolStripMenuItem();
                this.miReasonCodes.Name = "miReasonCodes";
                this.miReasonCodes.Size = new System.Drawing.Size(245, 22);
                this.miReasonCodes.Text = Strings.MenuNameReasonCodes;
                this.miReasonCodes.Click += new System.EventHandler(this.miReasonCodes_Click);

                this.mnuTools.DropDownItems.Add(this.miReasonCodes);
            }

            // "Client Disclaimers Maintenance..." Menu Button
            if(AppObject.AppConfig.UseClientDisclaimers && AppObject.User.ValidateSecurity("MaintainClientDisclaimers"))
            {
                // Client disclaimers need the UseClientDisclaimers flag plus the
                // MaintainClientDisclaimers right. There is no manufacturer check, so a dealer
                // holding the right sees this entry.
                this.toolStripMenuItemClientDisclaimers = new ToolStripMenuItem();
                this.toolStripMenuItemClientDisclaimers.Name = "toolStripMenuItemClientDisclaimers";
                this.toolStripMenuItemClientDisclaimers.Size = new System.Drawing.Size(245, 22);
                this.toolStripMenuItemClientDisclaimers.Text = string.Format(Strings.MenuNameSetupClientDisclaimers, string.IsNullOrEmpty(AppObject.AppConfig.SystemNameClientSingular) ? "Client" : AppObject.AppConfig.SystemNameClientSingular);
                this.toolStripMenuItemClientDisclaimers.Click += new System.EventHandler(this.toolStripMenuItemClientDisclaimers_Click);

                this.mnuTools.DropDownItems.Add(this.toolStripMenuItemClientDisclaimers);
            }

            // "Setup Required Data" Menu Button
            if (fIsManufacturer && AppObject.AppConfig.FullClientControl && AppObject.User.ValidateSecurity("CPSetupRequiredData"))
            {
                // Required data needs manufacturer status, the FullClientControl flag and the
                // CPSetupRequiredData right.
                this.menuItemRequiredData = new ToolStripMenuItem();
                this.menuItemRequiredData.Name = "menuItemRequiredData";
                this.menuItemRequiredData.Size = new System.Drawing.Size(245, 22);
                this.menuItemRequiredData.Text = Strings.MenuNameSetupRequiredData;
                this.menuItemRequiredData.Click += new System.EventHandler(this.menuItemRequiredData_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemRequiredData);
            }

            // "Exclusion Dates" Menu Button
            if (fIsManufacturer && AppObject.User.ValidateSecurity("SetupExclusionDates"))
            {
                // Exclusion dates need manufacturer status plus SetupExclusionDates.
                this.menuExclusionDates = new ToolStripMenuItem();
                this.menuExclusionDates.Name = "menuExclusionDates";
                this.menuExclusionDates.Size = new System.Drawing.Size(245, 22);
                this.menuExclusionDates.Text = Strings.MenuNameSetupExclusionDates;
                this.menuExclusionDates.Click += new System.EventHandler(this.menuExclusionDates_Click);

                this.mnuTools.DropDownItems.Add(this.menuExclusionDates);
            }

            // MOTD
            if (fIsManufacturer && AppObject.AppConfig.MessageOfTheDay && AppObject.User.ValidateSecurity("SetupMOTD"))
            {
                // Message of the day needs manufacturer status, the MessageOfTheDay flag and the
                // SetupMOTD right.
                this.miManageMOTD = new ToolStripMenuItem();
                this.miManageMOTD.Name = "miManageMOTD";
                this.miManageMOTD.Size = new System.Drawing.Size(245, 22);
                this.miManageMOTD.Text = Strings.MenuNameMessageOfTheDay;
                this.miManageMOTD.Click += new System.EventHandler(this.miManageMOTD_Click);

                this.mnuTools.DropDownItems.Add(this.miManageMOTD);
            }

            // "Setup Discount Codes" Menu Button
            if (fIsManufacturer && AppObject.User.ValidateSecurity("SetupDiscountCodes"))
            {
                // Discount codes need manufacturer status plus SetupDiscountCodes.
                this.menuSetupDiscountCodes = new ToolStripMenuItem();
                this.menuSetupDiscountCodes.Name = "menuSetupDiscountCodes";
                this.menuSetupDiscountCodes.Size = new System.Drawing.Size(245, 22);
                this.menuSetupDiscountCodes.Text = Strings.MenuNameSetupDiscountCodes;
                this.menuSetupDiscountCodes.Click += new System.EventHandler(this.menuSetupDiscountCodes_Click);

                this.mnuTools.DropDownItems.Add(this.menuSetupDiscountCodes);                
            }

            // "Customer Price Management" Menu Button
            if (fIsManufacturer && AppObject.User.ValidateSecurity("CustomerPriceManagement"))
            {
                // CustomerPriceManagement is one of the parent's triggers, so with the tool
                // enabled this entry always nests under it.
                this.menuItemCustomerPriceManagement = new ToolStripMenuItem();
                this.menuItemCustomerPriceManagement.Name = "menuItemCustomerPriceManagement";
                this.menuItemCustomerPriceManagement.Size = new System.Drawing.Size(245, 22);
                this.menuItemCustomerPriceManagement.Text = Strings.MenuNameCustomerPriceManagement;
                this.menuItemCustomerPriceManagement.Click += new System.EventHandler(this.menuItemCustomerPriceManagement_Click);

                if (hasAnyCatalogManagementTools)
                {
                    menuCatalogManagementTool.DropDownItems.Add( this.menuItemCustomerPriceManagement );
                }
                else
                    this.mnuTools.DropDownItems.Add(this.menuItemCustomerPriceManagement);
            }

            // "Centralized Product Filtering" Menu Button
            if ( fIsManufacturer && mangeCentralProdFiltering)
            {
                // mangeCentralProdFiltering already combines the manage and view rights, so a user
                // with view access only also gets this entry.
                this.menuItemCentralizedProductFilter = new ToolStripMenuItem();
                this.menuItemCentralizedProductFilter.Name = "menuItemCentralizedProductFilter";
                this.menuItemCentralizedProductFilter.Size = new System.Drawing.Size(245, 22);
                this.menuItemCentralizedProductFilter.Text = Strings.MenuNameCentralizedProductFiltering;
                this.menuItemCentralizedProductFilter.Click += new System.EventHandler(this.menuItemCentralizedProductFilter_Click);

                if (hasAnyCatalogManagementTools)
                {
                    menuCatalogManagementTool.DropDownItems.Add( this.menuItemCentralizedProductFilter );
                }
                else
                    this.mnuTools.DropDownItems.Add( this.menuItemCentralizedProductFilter );
            }
            // A single entry serves both catalog version and product version rules, and either
            // flag is enough. For example, holding ManageCatalogVersionFilteringRules while
            // EnableProductFilterVersionFilteringRules is off still shows the entry.
            if ( fIsManufacturer && ( manageCatalogVerFiltering || manageProductVerFiltering ) )
            {

                this.menuItemBrandVersionFilterRule = new ToolStripMenuItem();
                this.menuItemBrandVersionFilterRule.Name = "menuItemBrandVersionFilterRule";
                this.menuItemBrandVersionFilterRule.Size = new System.Drawing.Size( 245, 22 );
                this.menuItemBrandVersionFilterRule.Text = Strings.MenuNameVersionFilteringRule;
                this.menuItemBrandVersionFilterRule.Click += new System.EventHandler( this.menuItemBrandVersionFilterRule_Click );

                if ( hasAnyCatalogManagementTools )
                {
                    menuCatalogManagementTool.DropDownItems.Add( this.menuItemBrandVersionFilterRule );
                }
                else
                    this.mnuTools.DropDownItems.Add( this.menuItemBrandVersionFilterRule );
            }

            // Brand Filtering By Client
            if (fIsManufacturer && manageBrandFiltering)
            {
                // manageBrandFiltering already includes UseBrandFilteringByClient and the
                // view-or-manage rights, so only manufacturer status is added here.
                this.menuItemBrandFilteringByClient = new ToolStripMenuItem();
                this.menuItemBrandFilteringByClient.Name = "menuItemBrandFilteringByClient";
                this.menuItemBrandFilteringByClient.Size = new System.Drawing.Size(245, 22);
                this.menuItemBrandFilteringByClient.Text = string.Format(Strings.MenuNameBrandFilteringByClient, string.IsNullOrEmpty(AppObject.AppConfig.SystemNameClientSingular) ? "Client" : AppObject.AppConfig.SystemNameClientSingular);
                this.menuItemBrandFilteringByClient.Click += new System.EventHandler(this.menuItemBrandFilteringByClient_Click);

                if (hasAnyCatalogManagementTools)
                {
                    menuCatalogManagementTool.DropDownItems.Add( this.menuItemBrandFilteringByClient );
                }
                else
                    this.mnuTools.DropDownItems.Add( this.menuItemBrandFilteringByClient );
            }

            // "Setup Product Types..." Menu Button
            if (fIsManufacturer && AppObject.AppConfig.UseSelectableProductTypes)
            {
                // Product types depend on UseSelectableProductTypes for manufacturers. No security
                // right is checked.
                this.mnuToolsProductTypes = new ToolStripMenuItem();
                this.mnuToolsProductTypes.Name = "mnuToolsProductTypes";
                this.mnuToolsProductTypes.Size = new System.Drawing.Size(245, 22);
                this.mnuToolsProductTypes.Text = Strings.MenuNameSetupProductTypes;
                this.mnuToolsProductTypes.Click += new System.EventHandler(this.mnuToolsProductTypes_Click);

                this.mnuTools.DropDownItems.Add(this.mnuToolsProductTypes);
            }

            // Held Item Types
            if(fIsManufacturer && AppObject.AppConfig.EnableRetentionAndHeldItems)
            {
                // Held item types depend on EnableRetentionAndHeldItems for manufacturers.
                this.mnuToolsSetupHeldItemTypes = new ToolStripMenuItem();
                this.mnuToolsSetupHeldItemTypes.Name = "mnuToolsSetupHeldItemTypes";
                this.mnuToolsSetupHeldItemTypes.Size = new System.Drawing.Size( 245, 22 );
                this.mnuToolsSetupHeldItemTypes.Text = Strings.MenuNameSetupHeldItems;
                this.mnuToolsSetupHeldItemTypes.Click += new System.EventHandler(this.mnuToolsSetupHeldItemTypes_Click);

                this.mnuTools.DropDownItems.Add(this.mnuToolsSetupHeldItemTypes);
            }

            // "Setup Promotions"
            if (fIsManufacturer && AppObject.User.ValidateSecurity("SetupPromotions"))
            {
                // Promotions need manufacturer status plus SetupPromotions.
                this.menuSetupPromotions = new ToolStripMenuItem();
                this.menuSetupPromotions.Name = "menuSetupPromotions";
                this.menuSetupPromotions.Size = new System.Drawing.Size(245, 22);
                this.menuSetupPromotions.Text = Strings.MenuNameSetupPromotions;
                this.menuSetupPromotions.Click += new System.EventHandler(this.menuSetupPromotions_Click);

                this.mnuTools.DropDownItems.Add(this.menuSetupPromotions);
            }

            // Pricing Profiles
            if ( AppObject.AppConfig.EnablePricingProfiles && AppObject.User.ValidateSecurity( "CanSetUpPricingProfiles" ) && !AppObject.User.Manufacturer )
            {
                // Pricing profiles is the one entry in this section meant for non-manufacturer
                // users. It tests User.Manufacturer being false, together with
                // EnablePricingProfiles and CanSetUpPricingProfiles.
                this.menuSetupPricingProfiles = new ToolStripMenuItem();
                this.menuSetupPricingProfiles.Name = "menuSetupPricingProfiles";
                this.menuSetupPricingProfiles.Size = new System.Drawing.Size( 245, 22 );
                this.menuSetupPricingProfiles.Text=Strings.MenuNamePricingProfilesSetup;
                this.menuSetupPricingProfiles.Click += new System.EventHandler( this.menuSetupPricingProfiles_Click );

                this.mnuTools.DropDownItems.Add( this.menuSetupPricingProfiles );
            }

            // "Setup Client Tax Codes" Menu Button
            if (fIsManufacturer && AppObject.User.ValidateSecurity("SetupClientTaxCodes"))
            {
                // Client tax codes need manufacturer status plus SetupClientTaxCodes.
                this.menuItemSetupTaxCodes = new ToolStripMenuItem();
                this.menuItemSetupTaxCodes.Name = "menuItemSetupTaxCodes";
                this.menuItemSetupTaxCodes.Size = new System.Drawing.Size(245, 22);
                this.menuItemSetupTaxCodes.Text = Strings.MenuNameSetupTaxCodes;
                this.menuItemSetupTaxCodes.Click += new System.EventHandler(this.menuItemSetupTaxCodes_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemSetupTaxCodes);
            }

            // "Translator..." Menu Button
            if (fIsManufacturer && AppObject.User.ValidateSecurity("CustomerPriceManagement") && AppObject.AppConfig.EnableTranslator)
            {
                // The translator needs the CustomerPriceManagement right and EnableTranslator.
                // Unlike customer price management, it always sits directly on Tools, never under
                // the Catalog Management Tool.
                this.menuItemTranslator = new ToolStripMenuItem();
                this.menuItemTranslator.Name = "menuItemTranslator";
                this.menuItemTranslator.Size = new System.Drawing.Size(245, 22);
                this.menuItemTranslator.Text = Strings.MenuItemTranslator;
                this.menuItemTranslator.Click += new System.EventHandler(this.menuItemTranslator_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemTranslator);
            }

            // Pricing settings
            if ( fIsManufacturer && this.AppObject.User.ValidateSecurity( "EditSystemPricingSettings" ) )
            {
                // Pricing settings need manufacturer status plus EditSystemPricingSettings.
                this.tsmiPricingSettings = new ToolStripMenuItem();
                this.tsmiPricingSettings.Name = "tsmiPricingSettings";
                this.tsmiPricingSettings.Size = new System.Drawing.Size( 245, 22 );
                this.tsmiPricingSettings.Text = Strings.MenuNamePricingSettings;
                this.tsmiPricingSettings.Click += new System.EventHandler( this.tsmiPricingSettings_Click );

                this.mnuTools.DropDownItems.Add( this.tsmiPricingSettings );
            }       


            // "Resource Scheduling" Menu Button
            if (AppObject.AppConfig.ResourceScheduleModule && AppObject.User.ValidateSecurity("SetupResourceGroups"))
            {
                // The resource scheduling parent takes its visibility from NetworkIsAvailable at
                // build time. It always contains resource groups and schedulable users.
                this.menuResourceScheduling = new ToolStripMenuItem();
                this.menuResourceScheduling.Name = "menuResourceScheduling";
                this.menuResourceScheduling.Size = new System.Drawing.Size(245, 22);
                this.menuResourceScheduling.Text = Strings.MenuNameToolsResourceScheduling;
                this.menuResourceScheduling.Visible = AppObject.NetworkIsAvailable;

                this.miResourceGroups = new ToolStripMenuItem();
                this.miResourceGroups.Name = "miResourceGroups";
                this.miResourceGroups.Size = new System.Drawing.Size(195, 22);
                this.miResourceGroups.Text = Strings.MenuNameResourceSchedulingResourceGroups;
                this.miResourceGroups.Click += new System.EventHandler(this.miResourceGroups_Click);

                this.menuResourceScheduling.DropDownItems.Add(this.miResourceGroups);

                this.miSchedulableUsers = new ToolStripMenuItem();
                this.miSchedulableUsers.Name = "miSchedulableUsers";
                this.miSchedulableUsers.Size = new System.Drawing.Size(195, 22);
                this.miSchedulableUsers.Text = Strings.MenuNameResourceSchedulingSchedulableUsers;
                this.miSchedulableUsers.Click += new System.EventHandler(this.miSchedulableUsers_Click);

                this.menuResourceScheduling.DropDownItems.Add(this.miSchedulableUsers);

                // Cancellation reasons need SetupAppointmentCancellationReasons on top of the
                // SetupResourceGroups right that opened this block.
                if(AppObject.User.ValidateSecurity("SetupAppointmentCancellationReasons"))
                {
                    this.miCancellationReasons = new ToolStripMenuItem();
                    this.miCancellationReasons.Name = "miCancellationReasons";
                    this.miCancellationReasons.Size = new System.Drawing.Size(195, 22);
                    this.miCancellationReasons.Text = Strings.MenuNameResourceSchedulingCancellationReasons;
                    this.miCancellationReasons.Click += new System.EventHandler(this.miCancellationReasons_Click);

                    this.menuResourceScheduling.DropDownItems.Add(this.miCancellationReasons);
                }
                this.mnuTools.DropDownItems.Add(this.menuResourceScheduling);
            }

            // "Shipping Calendars" Menu Button
            if(fIsManufacturer && AppObject.AppConfig.UseShippingCalendar)
            {
                // Shipping calendars depend on UseShippingCalendar for manufacturers.
                this.menuItemShippingCalendars = new ToolStripMenuItem();
                this.menuItemShippingCalendars.Name = "menuItemShippingCalendars";
                this.menuItemShippingCalendars.Size = new System.Drawing.Size(245, 22);
                this.menuItemShippingCalendars.Text = Strings.MenuNameShippingCalendars;
                this.menuItemShippingCalendars.Click += new System.EventHandler(this.menuItemShippingCalendars_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemShippingCalendars);
            }

            // "Setup/Pricing Touch Times" menu
            if(QuoteServiceOrderHelper.AllowServiceOrders(AppObject) && AppObject.AppConfig.TouchTimeConfiguration != null && AppObject.AppConfig.TouchTimeConfiguration.Enabled)
            {
                // An empty SecurityForSetup means no right is required; otherwise the configured
                // right name is checked. Reaching this point already requires service orders to be
                // allowed and a non-null, enabled TouchTimeConfiguration. The null test comes
                // before Enabled, so a missing configuration is skipped instead of dereferenced.
                if(string.IsNullOrEmpty(AppObject.AppConfig.TouchTimeConfiguration.SecurityForSetup) || AppObject.User.ValidateSecurity(AppObject.AppConfig.TouchTimeConfiguration.SecurityForSetup))
                {
                    this.mnuTouchTimeSetup = new ToolStripMenuItem();
                    this.mnuTouchTimeSetup.Name = "mnuTouchTimeSetup";
                    this.mnuTouchTimeSetup.Size = new System.Drawing.Size(185, 22);
                    this.mnuTouchTimeSetup.Text = Strings.MenuNameTouchTimesSetup;
                    this.mnuTouchTimeSetup.Click += new System.EventHandler(this.mnuTouchTimeSetup_Click);

                    this.mnuTouchTimePricing = new System.Windows.Forms.ToolStripMenuItem();
                    this.mnuTouchTimePricing.Name = "mnuTouchTimePricing";
                    this.mnuTouchTimePricing.Size = new System.Drawing.Size(185, 22);
                    this.mnuTouchTimePricing.Text = Strings.MenuNameTouchTimesPricing;
                    this.mnuTouchTimePricing.Click += new System.EventHandler(this.mnuTouchTimePricing_Click);

                    this.mnuTouchTimes = new System.Windows.Forms.ToolStripMenuItem();
                    // Both children are created first and then placed into the new parent with
                    // AddRange, which keeps setup above pricing.
                    this.mnuTouchTimes.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.mnuTouchTimeSetup, this.mnuTouchTimePricing });
                    this.mnuTouchTimes.Name = "mnuTouchTimes";
                    this.mnuTouchTimes.Size = new System.Drawing.Size(245, 22);
                    this.mnuTouchTimes.Text = Strings.MenuNameToolsTouchTimes;
                    // As with the other network-dependent parents, visibility is fixed from
                    // NetworkIsAvailable at build time.
                    this.mnuTouchTimes.Visible = AppObject.NetworkIsAvailable;

                    this.mnuTools.DropDownItems.Add(this.mnuTouchTimes);
                }
            }

            // Setup Training
            if(fIsManufacturer && AppObject.User.ValidateSecurity("CanCustomizeTraining"))
            {
                // Training setup needs manufacturer status plus CanCustomizeTraining, and is
                // hidden when the network was unavailable at build time.
                this.mnuTraining = new ToolStripMenuItem();
                this.mnuTraining.Name = "mnuTraining";
                this.mnuTraining.Size = new System.Drawing.Size(245, 22);
                this.mnuTraining.Text = Strings.MenuNameSetupTraining;
                this.mnuTraining.Visible = AppObject.NetworkIsAvailable;
                this.mnuTraining.Click += new System.EventHandler(this.mnuTraining_Click);

                this.mnuTools.DropDownItems.Add(this.mnuTraining);
            }

            // Warranties
            if(fIsManufacturer && AppObject.AppConfig.WarrantyServiceAllowed)
            {
                // Warranties depend on WarrantyServiceAllowed for manufacturers.
                this.tsmiWarranties = new ToolStripMenuItem();
                this.tsmiWarranties.Name = "tsmiWarranties";
                this.tsmiWarranties.Size = new System.Drawing.Size(245, 22);
                this.tsmiWarranties.Text = Strings.MenuNameWarranties;
                this.tsmiWarranties.Click += new System.EventHandler(this.tsmiWarranties_Click);

                this.mnuTools.DropDownItems.Add(this.tsmiWarranties);
            }

            // Order Hold  (Two Way Communications)
            BaseQuoteHeaderField baseQuoteHeaderField = null;
            // The SiteMeasurement header field is looked up only when both the header
            // configuration and its ConfigValues exist. Otherwise, or when TryGetValue finds no
            // entry, baseQuoteHeaderField stays null and max21Visible starts false.
            if(AppObject.AppConfig.baseQuoteHeaderConfiguration != null && AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues != null)
                AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("SiteMeasurement", out baseQuoteHeaderField);

            // The starting value is true only for a manufacturer on a non-dealer system with a
            // visible SiteMeasurement field, a non-empty OrderHoldFilterTypes, and either no
            // VisibleSecurity or that right held.
            bool max21Visible = baseQuoteHeaderField != null && fIsManufacturer && baseQuoteHeaderField.Visible && !string.IsNullOrEmpty(AppObject.AppConfig.OrderHoldFilterTypes) && !AppObject.AppConfig.DealerSystem  &&
                (string.IsNullOrEmpty(baseQuoteHeaderField.VisibleSecurity) || AppObject.User.ValidateSecurity(baseQuoteHeaderField.VisibleSecurity));

            // For ShowOrderHoldQueue holders on a manufacturer, non-dealer system, the starting
            // value is overridden. With the verification queue off, the entry is simply shown.
            // With it on, the value is recomputed from the filter list, and when
            // OrderHoldFilterTypes is empty the starting value, necessarily false then, is kept.
            if (AppObject.User.ValidateSecurity("ShowOrderHoldQueue") && (!AppObject.AppConfig.DealerSystem && fIsManufacturer))
            {
                if(AppObject.AppConfig.EnableQuoteVerificationQueue)
                {
                    string orderHoldFilterTypes = AppObject.AppConfig.OrderHoldFilterTypes;
                    if(!string.IsNullOrEmpty(orderHoldFilterTypes))
                    {
                        // Only filters[0] of a single-entry list is converted, because ||
                        // short-circuits. Examples: "6" shows the entry only with CanVerifyQuotes,
                        // while "6,2" or "3" show it regardless. This recomputation can turn a
                        // true starting value false. Convert.ToByte throws on an entry that is not
                        // a number from 0 to 255, and nothing here catches it.
                        string[] filters = orderHoldFilterTypes.Split(',');
                        //if there was at least one item, and there was only one item and that item was the one for verification queue, require security
                        max21Visible = filters.Length != 1 || Convert.ToByte(filters[0]) != 6 || AppObject.User.ValidateSecurity("CanVerifyQuotes");
                    }
                }
                else
                    max21Visible = true;
            }

            if(max21Visible)
            {
                this.menuItemOrderHoldQueue = new ToolStripMenuItem();
                this.menuItemOrderHoldQueue.Name = "menuItemOrderHoldQueue";
                this.menuItemOrderHoldQueue.Size = new System.Drawing.Size(245, 22);
                // The caption is the configured OrderHoldQueueName with an ellipsis appended.
                this.menuItemOrderHoldQueue.Text = AppObject.AppConfig.OrderHoldQueueName + "...";
                this.menuItemOrderHoldQueue.Click += new System.EventHandler(this.menuItemOrderHoldQueue_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemOrderHoldQueue);
            }


            /************************** END MANUFACTURER CODE ***************************/
            /****************************************************************************/
            #endregion

            #region Local mode
            /************************* LOCAL MODE CODE **********************************/
            //Check if Local Mode

            // "Change Password..." Button -- Hide if option turned off.
            if (fIsManufacturer || !this.AppObject.User.LocalMode)
            {
                // Change password uses the manufacturer-or-not-local test and is additionally
                // suppressed by HideChangePasswordOption.
                if (!this.AppObject.AppConfig.HideChangePasswordOption)
                {
                    this.mnuChangePassword = new ToolStripMenuItem();
                    this.mnuChangePassword.Name = "mnuChangePassword";
                    this.mnuChangePassword.Size = new System.Drawing.Size(245, 22);
                    this.mnuChangePassword.Text = Strings.MenuNameChangePassword;
                    this.mnuChangePassword.Click += new System.EventHandler(this.mnuChangePassword_Click);

                    this.mnuTools.DropDownItems.Add(this.mnuChangePassword);
                }
            }

            if (fIsManufacturer || !this.AppObject.User.LocalMode)
            {
                if(this.AppObject.User.ValidateSecurity("ManageAttributeSignOffDisclaimer"))
                {
                    // The attribute sign-off disclaimer uses the same outer test, needs
                    // ManageAttributeSignOffDisclaimer, and is hidden when the network was
                    // unavailable at build time.
                    this.mnuToolsAttributeSignOffDisclaimer = new ToolStripMenuItem();
                    this.mnuToolsAttributeSignOffDisclaimer.Name = "mnuToolsAttributeSignOffDisclaimer";
                    this.mnuToolsAttributeSignOffDisclaimer.Size = new System.Drawing.Size(245, 22);
                    this.mnuToolsAttributeSignOffDisclaimer.Text = Strings.MenuAttributeSignOffDisclaimer;
                    this.mnuToolsAttributeSignOffDisclaimer.Visible = AppObject.NetworkIsAvailable;
                    this.mnuToolsAttributeSignOffDisclaimer.Click += new System.EventHandler(this.mnuToolsAttributeSignOffDisclaimer_Click);

                    this.mnuTools.DropDownItems.Add(this.mnuToolsAttributeSignOffDisclaimer);
                }
            }

            // support user
            if(AppObject.User.ValidateSecurity("SupportLogin") && !AppObject.User.ImpersonatedSession)
            {
                // Support login needs the SupportLogin right and is not offered inside a session
                // that is already impersonated.
                this.mnuToolsSupportUser = new ToolStripMenuItem();
                this.mnuToolsSupportUser.Name = "mnuToolsSupportUser";
                this.mnuToolsSupportUser.Size = new System.Drawing.Size(245, 22);
                this.mnuToolsSupportUser.Text = Strings.MenuNameToolsSupportUser;
                this.mnuToolsSupportUser.Click += new System.EventHandler(this.mnuToolsSupportUser_Click);

                this.mnuTools.DropDownItems.Add(this.mnuToolsSupportUser);
            }
            
            // Separator
            if(fIsManufacturer || !this.AppObject.User.LocalMode)
            {
                // The second separator uses the same manufacturer-or-not-local test as user
                // maintenance, so a dealer in local mode has no separator here.
                this.sepToolsMenu2 = new ToolStripSeparator();
                this.sepToolsMenu2.Name = "sepToolsMenu2";
                this.sepToolsMenu2.Size = new System.Drawing.Size(242, 6);
                this.mnuTools.DropDownItems.Add(this.sepToolsMenu2);
            }

            /********************** END LOCAL MODE CODE *********************************/
            /*****************************************************************************/
            #endregion

            #region Developer
            /************************** Developer Tools *********************************/

            //Validate if User is a developer
            if (AppObject.User.ValidateSecurity("Developer"))
            {

                //Form mnuDeveloperTools
                this.mnuDeveloperTools = new ToolStripMenuItem();
                // Developer tools depend only on the Developer right.
                this.mnuDeveloperTools.Name = "mnuDeveloperTools";
                this.mnuDeveloperTools.Size = new System.Drawing.Size(245, 22);
                this.mnuDeveloperTools.Text = Strings.MenuNameDeveloperTools;
                this.mnuDeveloperTools.Click += new System.EventHandler(this.mnuDeveloperTools_Click);

                this.mnuTools.DropDownItems.Add(this.mnuDeveloperTools);
            }


            // connectivity tests
            if (AppObject.AppConfig.ConnectivityTestsVisible)
            {
                // Connectivity tests depend only on ConnectivityTestsVisible. Unlike the other
                // entries, no Size is set, and the Name given differs from the field name.
                menuConnectivityTests = new ToolStripMenuItem();
                menuConnectivityTests.Name = "mnuLaunchConnectivityTests";
                menuConnectivityTests.Text = Strings.MenuNameLaunchConnectivityTests;
                menuConnectivityTests.Click +=new EventHandler(menuConnectivityTests_Click);

                this.mnuTools.DropDownItems.Add(this.menuConnectivityTests);
            }
            #endregion

            #region develeopper and user

            // "Options w/Change Colors" Button
            this.menuItemOptions = new ToolStripMenuItem();
            // Options is added unconditionally, so every user sees at least this entry besides the
            // first separator.
            this.menuItemOptions.Name = "menuItemOptions";
            this.menuItemOptions.Size = new System.Drawing.Size(245, 22);
            this.menuItemOptions.Text = Strings.MenuNameOptions;
            this.menuItemOptions.Click += new System.EventHandler(this.menuItemOptions_Click);

            this.mnuTools.DropDownItems.Add(this.menuItemOptions);
            #endregion

            #region Re-Price Quotes
            if(fIsManufacturer)
            {
                // "Reset Pricing" menu button
                if(AppObject.User.ValidateSecurity("RepriceQuotes"))
                {
                    // Repricing quotes needs manufacturer status plus RepriceQuotes.
                    this.menuItemRepriceQuotes = new ToolStripMenuItem();
                    this.menuItemRepriceQuotes.Name = "menuItemRepriceQuotes";
                    this.menuItemRepriceQuotes.Size = new System.Drawing.Size(245, 22);
                    this.menuItemRepriceQuotes.Text = Strings.MenuNameRepriceQuotes;
                    this.menuItemRepriceQuotes.Click += new System.EventHandler(this.menuItemRepriceQuotes_Click);

                    this.mnuTools.DropDownItems.Add(this.menuItemRepriceQuotes);
                }
            }

            #endregion

            #region Integration

            if(fIsManufacturer && AppObject.User.ValidateSecurity("IntegrationManager"))
            {
                // Separator
                this.sepToolsMenu3 = new ToolStripSeparator();
                // The third separator is keyed to IntegrationManager, not IntegrationLog. A user
                // holding IntegrationLog alone gets server logs with no separator before it.
                this.sepToolsMenu3.Name = "sepToolsMenu3";
                this.sepToolsMenu3.Size = new System.Drawing.Size(242, 6);
                this.mnuTools.DropDownItems.Add(this.sepToolsMenu3);
            }

            if(fIsManufacturer && AppObject.User.ValidateSecurity("IntegrationLog"))
            {
                // Form auditLogToolStripMenuItem
                this.auditLogToolStripMenuItem = new ToolStripMenuItem();
                // The four remote SQL log entries are built first and later placed under
                // remoteSQLLogToolStripMenuItem by AddRange. They are never added to Tools
                // directly.
                this.auditLogToolStripMenuItem.Name = "auditLogToolStripMenuItem";
                this.auditLogToolStripMenuItem.Size = new System.Drawing.Size(161, 22);
                this.auditLogToolStripMenuItem.Text = Strings.MenuNameRemotingAuditLog;
                this.auditLogToolStripMenuItem.Click += new System.EventHandler(this.auditLogToolStripMenuItem_Click);

                // Form exceptionLogToolStripMenuItem
                this.exceptionLogToolStripMenuItem = new ToolStripMenuItem();
                this.exceptionLogToolStripMenuItem.Name = "exceptionLogToolStripMenuItem";
                this.exceptionLogToolStripMenuItem.Size = new System.Drawing.Size(161, 22);
                this.exceptionLogToolStripMenuItem.Text = Strings.MenuNameRemotingExceptionLog;
                this.exceptionLogToolStripMenuItem.Click += new System.EventHandler(this.exceptionLogToolStripMenuItem_Click);

                // Form functionLogToolStripMenuItem
                this.functionLogToolStripMenuItem = new ToolStripMenuItem();
                this.functionLogToolStripMenuItem.Name = "functionLogToolStripMenuItem";
                this.functionLogToolStripMenuItem.Size = new System.Drawing.Size(161, 22);
                this.functionLogToolStripMenuItem.Text = Strings.MenuNameRemotingFunctionLog;
                this.functionLogToolStripMenuItem.Click += new System.EventHandler(this.functionLogToolStripMenuItem_Click);

                // Form currentSessionsToolStripMenuItem
                this.currentSessionsToolStripMenuItem = new ToolStripMenuItem();
                this.currentSessionsToolStripMenuItem.Name = "currentSessionsToolStripMenuItem";
                this.currentSessionsToolStripMenuItem.Size = new System.Drawing.Size(161, 22);
                this.currentSessionsToolStripMenuItem.Text = Strings.MenuNameRemotingCurrentSessions;
                this.currentSessionsToolStripMenuItem.Click += new System.EventHandler(this.currentSessionsToolStripMenuItem_Click);

                // Form menuServerLogs
                this.menuServerLogs = new ToolStripMenuItem();
                // The server logs parent has no Click handler. It collects the integration log,
                // server processing log, hash code log and remote SQL log, plus application errors
                // when that submenu has content.
                this.menuServerLogs.Name = "menuServerLogs";
                this.menuServerLogs.Size = new System.Drawing.Size(245, 22);
                this.menuServerLogs.Text = Strings.MenuNameToolsServerLogs;

                // Form menuItemIntegrationLog
                this.menuItemIntegrationLog = new ToolStripMenuItem();
                this.menuItemIntegrationLog.Name = "menuItemIntegrationLog";
                this.menuItemIntegrationLog.Size = new System.Drawing.Size(198, 22);
                this.menuItemIntegrationLog.Text = Strings.MenuNameServerLogsIntegrationLog;
                this.menuItemIntegrationLog.Click += new System.EventHandler(this.menuItemIntegrationLog_Click);

                this.menuServerLogs.DropDownItems.Add(this.menuItemIntegrationLog);

                // Form menuItemServerProcessingLog
                this.menuItemServerProcessingLog = new ToolStripMenuItem();
                this.menuItemServerProcessingLog.Name = "menuItemServerProcessingLog";
                this.menuItemServerProcessingLog.Size = new System.Drawing.Size(198, 22);
                this.menuItemServerProcessingLog.Text = Strings.MenuNameServerLogServerProcessingLog;
                this.menuItemServerProcessingLog.Click += new System.EventHandler(this.menuItemServerProcessingLog_Click);

                this.menuServerLogs.DropDownItems.Add(this.menuItemServerProcessingLog);
                
                // Form menuItemHashCodeLog
                this.menuItemHashCodeLog = new ToolStripMenuItem();
                this.menuItemHashCodeLog.Name = "menuItemHashCodeLog";
                this.menuItemHashCodeLog.Size = new System.Drawing.Size(198, 22);
                this.menuItemHashCodeLog.Text = Strings.MenuNameServerLogHashCodeLog;
                this.menuItemHashCodeLog.Click += new System.EventHandler(this.menuItemHashCodeLog_Click);

                this.menuServerLogs.DropDownItems.Add(this.menuItemHashCodeLog);

                // Form remoteSQLLogToolStripMenuItem
                this.remoteSQLLogToolStripMenuItem = new ToolStripMenuItem();
                // The AddRange order fixes the submenu order: audit, exception, function, then
                // current sessions.
                this.remoteSQLLogToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] {
                    this.auditLogToolStripMenuItem,
                    this.exceptionLogToolStripMenuItem,
                    this.functionLogToolStripMenuItem,
                    this.currentSessionsToolStripMenuItem});
                this.remoteSQLLogToolStripMenuItem.Name = "remoteSQLLogToolStripMenuItem";
                this.remoteSQLLogToolStripMenuItem.Size = new System.Drawing.Size(198, 22);
                this.remoteSQLLogToolStripMenuItem.Text = Strings.MenuNameRemoteSQLLog;

                this.menuServerLogs.DropDownItems.Add(this.remoteSQLLogToolStripMenuItem);

                // Form applicationErrorsToolStripMenuItem
                if(AppObject.AppConfig.ArchiveConfiguraton != null)
                {
                    // The application errors submenu is assembled only when an archive
                    // configuration object exists. Each child depends on its own connection string
                    // or database name.
                    this.applicationErrorsToolStripMenuItem = new ToolStripMenuItem();
                    this.applicationErrorsToolStripMenuItem.Name = "applicationErrorsToolStripMenuItem";
                    this.applicationErrorsToolStripMenuItem.Size = new System.Drawing.Size(168, 22);
                    this.applicationErrorsToolStripMenuItem.Text = Strings.MenuNameApplicationErrors;

                    if(!string.IsNullOrEmpty(AppObject.AppConfig.ArchiveConfiguraton.ArchiveConnectionString))
                    {
                        this.archiveDBToolStripMenuItem = new ToolStripMenuItem();
                        this.archiveDBToolStripMenuItem.Name = "archiveDBToolStripMenuItem";
                        this.archiveDBToolStripMenuItem.Size = new System.Drawing.Size(199, 22);
                        this.archiveDBToolStripMenuItem.Text = Strings.MenuNameApplicationErrorsArchive;
                        this.archiveDBToolStripMenuItem.Click += new System.EventHandler(this.archiveDBToolStripMenuItem_Click);

                        this.applicationErrorsToolStripMenuItem.DropDownItems.Add(this.archiveDBToolStripMenuItem);

                        // The archive Centerpoint entry is nested inside the archive check, so it
                        // needs both ArchiveConnectionString and ArchiveCenterpointDatabase.
                        // CenterpointDatabase alone yields only the plain Centerpoint entry.
                        if(!string.IsNullOrEmpty(AppObject.AppConfig.ArchiveConfiguraton.ArchiveCenterpointDatabase))
                        {
                            this.archiveCenterpointDBToolStripMenuItem = new ToolStripMenuItem();
                            this.archiveCenterpointDBToolStripMenuItem.Name = "archiveCenterpointDBToolStripMenuItem";
                            this.archiveCenterpointDBToolStripMenuItem.Size = new System.Drawing.Size(199, 22);
                            this.archiveCenterpointDBToolStripMenuItem.Text = Strings.MenuNameApplicationErrorsArchiveCenterpoint;
                            this.archiveCenterpointDBToolStripMenuItem.Click += new System.EventHandler(this.archiveCenterpointDBToolStripMenuItem_Click);

                            this.applicationErrorsToolStripMenuItem.DropDownItems.Add(this.archiveCenterpointDBToolStripMenuItem);
                        }
                    }

                    if(!string.IsNullOrEmpty(AppObject.AppConfig.ArchiveConfiguraton.CenterpointDatabase))
                    {
                        this.centerpointDBToolStripMenuItem = new ToolStripMenuItem();
                        this.centerpointDBToolStripMenuItem.Name = "centerpointDBToolStripMenuItem";
                        this.centerpointDBToolStripMenuItem.Size = new System.Drawing.Size(199, 22);
                        this.centerpointDBToolStripMenuItem.Text = Strings.MenuNameApplicationErrorsCenterpoint;
                        this.centerpointDBToolStripMenuItem.Click += new System.EventHandler(this.centerpointDBToolStripMenuItem_Click);

                        this.applicationErrorsToolStripMenuItem.DropDownItems.Add(this.centerpointDBToolStripMenuItem);
                    }

                    // When neither setting produced a child, the empty parent is dropped and its
                    // field set to null. A non-null applicationErrorsToolStripMenuItem therefore
                    // means it was added with at least one child.
                    if(applicationErrorsToolStripMenuItem.DropDownItems.Count > 0)
                        this.menuServerLogs.DropDownItems.Add(this.applicationErrorsToolStripMenuItem);
                    else
                        this.applicationErrorsToolStripMenuItem = null;
                }

                // Server logs is appended only after all its children, including the optional
                // application errors submenu, are in place.
                this.mnuTools.DropDownItems.Add(this.menuServerLogs);
            }

            // Form Integration Manager
            if(fIsManufacturer && AppObject.User.ValidateSecurity("IntegrationManager"))
            {
                // The integration manager comes after server logs and shares its right with the
                // third separator above.
                this.IntegrationManagerMenu = new ToolStripMenuItem();
                this.IntegrationManagerMenu.Name = "IntegrationManagerMenu";
                this.IntegrationManagerMenu.Size = new System.Drawing.Size(245, 22);
                this.IntegrationManagerMenu.Text = Strings.MenuNameIntegrationManager;
                this.IntegrationManagerMenu.Click += new System.EventHandler(this.IntegrationManagerMenu_Click);

                this.mnuTools.DropDownItems.Add(this.IntegrationManagerMenu);
            }

            #endregion

            #region BilltoReceivable

            if(fIsManufacturer && !AppObject.AppConfig.ShowCustomCreditMenuItem && AppObject.User.ValidateSecurity("CreateCreditMemo"))
            {
                // The credit memo submenu is for manufacturers with CreateCreditMemo, and only
                // when ShowCustomCreditMenuItem is off.
                this.menuItemCreditMemoType = new System.Windows.Forms.ToolStripMenuItem();
                this.menuItemCreditMemoType.Name = "menuItemCreditMemoType";
                this.menuItemCreditMemoType.Size = new System.Drawing.Size(173, 22);
                this.menuItemCreditMemoType.Text = Strings.MenuNameCreditMemoType;
                this.menuItemCreditMemoType.Click += new System.EventHandler(this.menuItemCreditMemoType_Click);

                this.menuItemCreditMemo = new System.Windows.Forms.ToolStripMenuItem();
                this.menuItemCreditMemo.Name = "menuItemCreditMemo";
                this.menuItemCreditMemo.Size = new System.Drawing.Size(173, 22);
                this.menuItemCreditMemo.Text = Strings.MenuNameCreditMemo;
                this.menuItemCreditMemo.Click += new System.EventHandler(this.menuItemCreditMemo_Click);

                this.menuItemCreditMemoAll = new System.Windows.Forms.ToolStripMenuItem();
                this.menuItemCreditMemoAll.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                    this.menuItemCreditMemoType,
                    this.menuItemCreditMemo});
                this.menuItemCreditMemoAll.Name = "menuItemCreditMemoAll";
                this.menuItemCreditMemoAll.Size = new System.Drawing.Size(245, 22);
                this.menuItemCreditMemoAll.Text = Strings.MenuNameToolsCreditMemo;
                // The parent's Click is wired to the same handler as the menuItemCreditMemo child,
                // so clicking the parent entry itself also runs the credit memo action.
                this.menuItemCreditMemoAll.Click += new System.EventHandler(this.menuItemCreditMemo_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemCreditMemoAll);
            }

            #endregion

            #region DBAdmin

            if(fIsManufacturer && AppObject.User.ValidateSecurity("SetLocalDBPassword"))
            {
                // Form menuItemSetCenterpointPassword
                this.menuItemSetCenterpointPassword = new ToolStripMenuItem();
                // Setting the Centerpoint password needs manufacturer status plus
                // SetLocalDBPassword.
                this.menuItemSetCenterpointPassword.Name = "menuItemSetCenterpointPassword";
                this.menuItemSetCenterpointPassword.Size = new System.Drawing.Size(245, 22);
                this.menuItemSetCenterpointPassword.Text = Strings.MenuItemSetCenterpointPassword;
                this.menuItemSetCenterpointPassword.Click += new System.EventHandler(this.menuItemSetCenterpointPassword_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemSetCenterpointPassword);
            }

            #endregion

            #region Views

            if(fIsManufacturer && AppObject.User.ValidateSecurity("ManageCenterpointViews"))
            {
                // Form menuItemCenterpointViews
                this.menuItemCenterpointViews = new ToolStripMenuItem();
                // Centerpoint views need manufacturer status plus ManageCenterpointViews.
                this.menuItemCenterpointViews.Name = "menuItemCenterpointViews";
                this.menuItemCenterpointViews.Size = new System.Drawing.Size(245, 22);
                this.menuItemCenterpointViews.Text = Strings.MenuNameCenterpointViews;
                this.menuItemCenterpointViews.Click += new System.EventHandler(this.menuItemCenterpointViews_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemCenterpointViews);
            }
            #endregion

            #region Fax

            if (fIsManufacturer && AppObject.User.ValidateSecurity("FaxQueue"))
            {
                // The fax queue needs manufacturer status plus the FaxQueue right.
                this.menuItemFaxQueue = new System.Windows.Forms.ToolStripMenuItem();
                this.menuItemFaxQueue.Name = "menuItemFaxQueue";
                this.menuItemFaxQueue.Size = new System.Drawing.Size(245, 22);
                this.menuItemFaxQueue.Text = Strings.MenuNameFaxQueue;
                this.menuItemFaxQueue.Click += new System.EventHandler(this.menuItemFaxQueue_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemFaxQueue);
            }
            #endregion

            #region Product Knowledge Testing

            // Only allow it for dealers (managers use the Testing menu)
            if (!AppObject.VendorMode)
            {
                // Enable it if they have the ability to do at least one (if they can create tests, they can necessarilly run tests too)
                if(this.AppObject.User.ValidateSecurity("RunPKTests") || this.AppObject.User.ValidateSecurity("CreatePKTests"))
                {
                    this.menuItemPKTesting = new System.Windows.Forms.ToolStripMenuItem();
                    this.menuItemPKTesting.Name = "menuItemPKTesting";
                    this.menuItemPKTesting.Size = new System.Drawing.Size(245, 22);
                    this.menuItemPKTesting.Text = Strings.MenuNameProductKnowledgeTesting;
                    this.menuItemPKTesting.Click += new System.EventHandler(this.menuItemPKTesting_Click);

                    this.mnuTools.DropDownItems.Add(this.menuItemPKTesting);
                }
            }

            #endregion

            #region Stock Unit ....
            if(fIsManufacturer && !AppObject.VendorMode && this.AppObject.User.ValidateSecurity("ManageStockUnits"))
            {
                // Stock unit management needs manufacturer status, vendor mode off and
                // ManageStockUnits. Its caption is formatted with SystemNameStockUnit converted by
                // ToTitleCase.
                this.menuItemSKUManagement = new System.Windows.Forms.ToolStripMenuItem();
                this.menuItemSKUManagement.Name = "menuItemSKUManagement";
                this.menuItemSKUManagement.Size = new System.Drawing.Size(245, 22);
                this.menuItemSKUManagement.Text = string.Format(Strings.MenuNameStockUnitManagement, AppObject.AppConfig.SystemNameStockUnit.ToTitleCase());
                this.menuItemSKUManagement.Click += new System.EventHandler(this.menuItemSKUManagement_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemSKUManagement);
            }
            #endregion ...Stock Unit
            #region Limited Actions IO, TouchQuote
            if (this.AppObject.User.ValidateSecurity( "LimitedActionsIO" ))
            {
                this.menuLimitedActionsIO = new ToolStripMenuItem();
                this.menuLimitedActionsIO.Name = "menuLimitedActionsIO";
                this.menuLimitedActionsIO.Size = new Size(245, 22);
                // This caption also receives the stock unit name as its format argument. The entry
                // itself needs only the LimitedActionsIO right, with no manufacturer or mode
                // check.
                this.menuLimitedActionsIO.Text = string.Format(Strings.MenuNameLimitedActionsIO, AppObject.AppConfig.SystemNameStockUnit.ToTitleCase());
                this.menuLimitedActionsIO.Click += new System.EventHandler(this.menuLimitedActionsIO_Click);

                this.mnuTools.DropDownItems.Add(this.menuLimitedActionsIO);
            }
            
            #endregion Limited Actions IO TouchQuote
            
            #region TouchQuote
            // TouchQuote depends on UseTouchQuoteForWindows(). string.Format is called with no
            // arguments, so the resource text must contain no placeholders.
            if (UseTouchQuoteForWindows())
            {
                this.menuItemTouchQuote = new ToolStripMenuItem();
                this.menuItemTouchQuote.Name = "menuItemTouchQuote";
                this.menuItemTouchQuote.Size = new System.Drawing.Size(245, 22);
                this.menuItemTouchQuote.Text = string.Format(Strings.ToolsMenuTouchQuote);
                this.menuItemTouchQuote.Click += new System.EventHandler(this.menuItemTouchQuote_Click);

                this.mnuTools.DropDownItems.Add(this.menuItemTouchQuote);
            }
            #endregion Limited Actions IO TouchQuote
            
            #region Custom Menu Option
            // custom option
            ProgrammingPoints.GetCustomerCPMenuOptionsParameters parameters = new ProgrammingPoints.GetCustomerCPMenuOptionsParameters(AppObject);
            // Custom options come from the programming points, which receive the AppObject through
            // the parameters object.
            List<CustomerCPMenuOption> customMenuOptions = m_oProgrammingPoints.GetCustomMenuOptions(parameters);
            if(customMenuOptions.Count > 0)
            {
                // The dictionary is cleared only when at least one option is returned. With an
                // empty list, no separator is added and the dictionary keeps whatever entries it
                // already held.
                m_dictCustomMenuOptions.Clear();
                // An unnamed separator is added before the custom options, which keeps them apart
                // from the built-in entries.
                this.mnuTools.DropDownItems.Add(new ToolStripSeparator() { Size = new System.Drawing.Size(242, 6) });
                foreach(CustomerCPMenuOption cmo in customMenuOptions)
                {
                    // Name, Text and dictionary key all come from cmo.Name, so each menu entry's
                    // Name matches its dictionary key. All custom entries share one Click handler.
                    ToolStripMenuItem ccmoMenuItem = new ToolStripMenuItem(cmo.Name) { Name = cmo.Name, Text = cmo.Name, Size = new System.Drawing.Size(245, 22) };
                    ccmoMenuItem.Click += new System.EventHandler(this.CustomMenuOption_Click);
                    mnuTools.DropDownItems.Add(ccmoMenuItem);
                    // Dictionary.Add throws ArgumentException when two options share a name. That
                    // ends the loop and the rest of this method, including attaching mnuTools to
                    // the main menu.
                    m_dictCustomMenuOptions.Add(cmo.Name, cmo);
                }
            }
            #endregion
            // Tools is attached to mainMenu1 only here, after every entry is built. Its position
            // among the main menu entries depends on when this method runs relative to the form's
            // other menu setup.
            this.mainMenu1.Items.Add(this.mnuTools);
            
            return;
            
        }
        #endregion
    }
}
