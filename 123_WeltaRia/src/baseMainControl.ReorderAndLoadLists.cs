/*
 * Lays out the quote header area of this control and fills its drop-down lists. ReOrderControls
 * walks the configured header fields in sorted order and pairs each field's internal name with an
 * editor and a label. It stacks the visible pairs down panelMain with a running Y offset, hides
 * the rest, and then places the sold-to and custom panels below the result. Some fields get
 * companion controls, such as side buttons, a percentage box, a custom-discount box or a rush
 * warning, and these are placed after their field's row has advanced the offset. The Load methods
 * each clear and refill one combo box and then pick a default, usually asking SetBlankAnswer
 * first. The LoadDefault methods read the first row of GetClientShippingDS and select a matching
 * item, and the programming-points hook can also supply a shipping branch.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia
{
    public partial class baseMainControl : System.Windows.Forms.UserControl
    {

        /// <summary>
        /// Rebuilds the header layout from scratch on each call, so it can run again after
        /// configuration or visibility changes. Rows are positioned in the order GetSortedData
        /// returns, and hidden fields take no vertical space.
        /// </summary>
        private void ReOrderControls()
        {
            // cPanelY is the top of the next row. Each visible row advances it by its editor's
            // height plus 8; for example, a 20px combo placed at Y 8 moves the next row to 36.
            int cPanelY = 8; // reset countY. 8 is the topMost value
            System.Drawing.Point pt;

            // A field whose internal name matches no case below and does not contain
            // "Configurable" leaves both controls null, so the whole layout block is skipped for
            // it.
            foreach (BaseQuoteHeaderFieldWriteable oConfigField in GetSortedData())
            {
                Control tCheck = null;
                Control lCheck = null;
                // Maps each known field constant to its editor and label. An unmatched name leaves
                // both variables null.
                switch (oConfigField.InternalName)
                {
                    case REQUIRED_DATA_FIELD_CLIENTTAXCODE:
                        tCheck = this.txtTaxCode;
                        lCheck = this.lblTaxCode;
                        break;
                    case REQUIRED_DATA_FIELD_COMPLETIONDATE:
                        tCheck = this.dtCompletionDate;
                        lCheck = this.lblCompletionDate;
                        break;
                    case REQUIRED_DATA_FIELD_ORDERTYPE:
                        tCheck = this.comboOrderType;
                        lCheck = this.lblOrderType;
                        break;
                    case REQUIRED_DATA_FIELD_BUSINESSSEGMENT:
                        tCheck = this.comboBusinessSegment;
                        lCheck = this.lblBusinessSegment;
                        break;
                    case REQUIRED_DATA_FIELD_CREDITHOLD:
                        tCheck = this.chxCreditHoldOverride;
                        lCheck = this.lblCreditHoldOverride;
                        break;
                    case REQUIRED_DATA_FIELD_ALTERNATEQUOTE:
                        tCheck = this.comboAlternateQuote;
                        lCheck = this.lblAlternateQuote;
                        break;
                    case REQUIRED_DATA_FIELD_DATEREQUESTED:
                        tCheck = this.dtNeededBy;
                        lCheck = this.lblDateRequested;
                        break;
                    case REQUIRED_DATA_FIELD_DEPOSITRECEIVED:
                        tCheck = this.txtDepositReceived;
                        lCheck = this.lblDepositReceived;
                        break;
                    case REQUIRED_DATA_FIELD_DISCOUNT:
                        tCheck = this.comboDiscount;
                        lCheck = this.lblDiscount;
                        break;
                    case REQUIRED_DATA_FIELD_DROPNUMBER:
                        tCheck = this.textDropNumber;
                        lCheck = this.lblDropNumber;
                        break;
                    case REQUIRED_DATA_FIELD_EXPANDABLEBITFIELD:
                        tCheck = this.chkExpandable;
                        lCheck = this.lblExpandableCheckbox;
                        break;
                    case REQUIRED_DATA_FIELD_EXPANDABLEDATEFIELD:
                        tCheck = this.dtExpandable;
                        lCheck = this.lblExpandableDate;
                        break;
                    case REQUIRED_DATA_FIELD_EXPANDABLEFIELD:
                        tCheck = this.comboBoxQuoteHeaderExpandableField;
                        lCheck = this.labelQuoteHeaderExpandableField;
                        break;
                    case REQUIRED_DATA_FIELD_FOB:
                        tCheck = this.comboFOB;
                        lCheck = this.lblFOB;
                        break;
                    case REQUIRED_DATA_FIELD_INSTALLATION:
                        tCheck = this.comboInstallation;
                        lCheck = this.lblInstallation;
                        break;
                    case REQUIRED_DATA_FIELD_LEADTIME:
                        tCheck = this.txtLeadTime;
                        lCheck = this.lblLeadTime;
                        break;
                    case REQUIRED_DATA_FIELD_LOADDATE:
                        tCheck = this.dtLoadDate;
                        lCheck = this.lblLoadDate;
                        break;
                    case REQUIRED_DATA_FIELD_ORDERCOMMENT:
                        tCheck = this.textComment;
                        lCheck = this.lblComment;
                        break;
                    case REQUIRED_DATA_FIELD_PRICINGTYPE:
                        tCheck = this.comboPricingType;
                        lCheck = this.lblPricingType;
                        break;
                    case REQUIRED_DATA_FIELD_PURCHASEORDER:
                        tCheck = this.txtPurchaseOrder;
                        lCheck = this.lblPurchaseOrder;
                        break;
                    case REQUIRED_DATA_FIELD_RUSH:
                        tCheck = this.comboRush;
                        lCheck = this.lblRush;
                        break;
                    case REQUIRED_DATA_FIELD_SALESPERSON:
                        tCheck = this.comboSalesPerson;
                        lCheck = this.lblSalesPerson;
                        break;
                    case REQUIRED_DATA_FIELD_SALESTERMS:
                        tCheck = this.comboSalesTerms;
                        lCheck = this.lblSalesTerms;
                        break;
                    case REQUIRED_DATA_FIELD_SHIPDATE:
                        tCheck = this.dtShipDate;
                        lCheck = this.lblShipDate;
                        break;
                    case REQUIRED_DATA_FIELD_SHIPPINGBRANCH:
                        tCheck = this.comboBranch;
                        lCheck = this.lblBranch;
                        break;
                    case REQUIRED_DATA_FIELD_SHIPPINGMETHOD:
                        tCheck = this.comShippingMethod;
                        lCheck = this.lblShippingMethod;
                        break;
                    case REQUIRED_DATA_FIELD_SHIPPINGZONE:
                        tCheck = this.comboShippingZone;
                        lCheck = this.lblShippingZone;
                        break;
                    case REQUIRED_DATA_FIELD_SITEMEASUREMENT:
                        tCheck = this.comboSiteMeasureStatus;
                        lCheck = this.lblSiteMeasureStatus;
                        break;
                    case REQUIRED_DATA_FIELD_SITEMEASUREMENTDATE:
                        tCheck = this.dtSiteMeasureDate;
                        lCheck = this.lblSiteMeasureDate;
                        break;
                    case REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD:
                        tCheck = this.cmbHeldItemDeliveryMethod;
                        lCheck = this.lblHeldItemDeliveryMethod;
                        break;
                    case REQUIRED_DATA_FIELD_RETENTIONBILLDATE:
                        tCheck = dtpRetentionBillDate;
                        lCheck = lblRetentionBillDate;
                        break;
                    case REQUIRED_DATA_FIELD_PROMOTION:
                        tCheck = cmbPromotion;
                        lCheck = lblPromotion;
                        break;
                    case REQUIRED_DATA_FIELD_QUOTE_EFFECTIVE_DATE:
                        tCheck = edpQuoteEffectiveDateHost;
                        lCheck = lblQuoteEffectiveDate;
                        break;
                }

               
                // Configurable fields use controls kept in the two dictionaries keyed by internal
                // name. The indexer throws KeyNotFoundException if a name containing
                // "Configurable" has no entry.
                if (oConfigField.InternalName.Contains("Configurable"))
                {
                    tCheck = m_dctConfigurableFieldControls[oConfigField.InternalName];
                    lCheck = m_dctConfigurableFieldLabels[oConfigField.InternalName];

                    // The label height is 16 logical pixels scaled by the vertical DPI, so at 144
                    // DPI it becomes 16 * 144 / 96 = 24.
                    using (Graphics g = this.CreateGraphics())
                        lCheck.Height = Convert.ToInt32(16 * g.DpiY / 96);
                }

                // Everything below, including the companion-control blocks for specific fields,
                // runs only when this field resolved to both an editor and a label.
                if (tCheck != null && lCheck != null)
                {
                    //Check the current DPI
                    using (Graphics g = this.CreateGraphics())
                    {
                        // Both offsets are stored in class fields as logical pixels scaled by the
                        // horizontal DPI. At 120 DPI the editor column starts at 128 * 120 / 96 =
                        // 160 and the adjustment is 24 * 120 / 96 = 30. Other code that reads them
                        // sees the values from the last field processed.
                        cControlStartX = Convert.ToInt32(128 * g.DpiX / 96);
                        cHeldItemsXAdjustment = Convert.ToInt32(24 * g.DpiX / 96);
                    }
                    // A field needs both flags to take a row. Otherwise both controls are hidden
                    // and cPanelY is not advanced, so no gap is left.
                    if (oConfigField.Visible == true && oConfigField.ShowControlToUser == true)  // control is visible and to be shown
                    {
                        // Move the label
                        pt = new System.Drawing.Point();
                        // The label sits 2px below the top of the row, so its text lines up with
                        // the editor beside it.
                        pt.Y = cPanelY + 2;
                        pt.X = 8;
                        lCheck.Location = pt;

                        // Move the component
                        pt = new System.Drawing.Point();
                        pt.Y = cPanelY;
                        pt.X = cControlStartX;
                        tCheck.Location = pt;

                        //this will set the individual width of each of the above said controls only when the BA remarks
                        //"to display the combo box text in two lines, please reduce its width".
                        if (m_bUseHeldItemsXAdjustment)
                        {
                            tCheck.Width -= cHeldItemsXAdjustment;
                        }

                        // The editor stretches from the editor column to 8px short of panelMain's
                        // right edge. For example, a 400px panel at 96 DPI gives a width of 400 -
                        // 8 - 128 = 264.
                        tCheck.Width = panelMain.Width - 8 - cControlStartX;
                        cPanelY = cPanelY + tCheck.Height + 8; // next row is 8px lower
                        tCheck.Visible = true;
                        lCheck.Visible = true;
                    }
                    else // control should be hidden
                    {
                        tCheck.Visible = false;
                        lCheck.Visible = false;
                    }

                    // This block runs for the sales person field whether or not its row was shown.
                    // It uses the combo's current location, which is the new row only when the
                    // field was laid out above.
                    if (oConfigField.InternalName == REQUIRED_DATA_FIELD_SALESPERSON)
                    {
                        if (m_bCommissionVisable)
                        {
                            // The commission button is lifted 1px above the combo's row. The combo
                            // then gives up the button's width plus an 8px gap so the two sit side
                            // by side.
                            butCommission.Location = new System.Drawing.Point(butCommission.Location.X, tCheck.Location.Y - 1);
                            comboSalesPerson.Width -= (butCommission.Width + 8);
                        }
                        else if (m_bUseHeldItemsXAdjustment && comboSalesPerson.Tag == null)//Even though the x-coordinate is adjusted when 'MassReOrderMode == false' and 'showHeldItemsView == false', still 'comboSalesPerson' width needs to be adjusted.
                        {
                            comboSalesPerson.Width += cHeldItemsXAdjustment;
                            comboSalesPerson.Tag = true;//This is set because the width of the control need not be changed during each iteration.
                        }
                    }

                    // Both variables are cleared so that each field-specific block below picks its
                    // own controls and cannot reuse this row's.
                    tCheck = null;
                    lCheck = null;

                    // The tax code field takes a second row for the percentage box, and it places
                    // the history button at the right end of the first row.
                    if (oConfigField.InternalName == REQUIRED_DATA_FIELD_CLIENTTAXCODE)
                    {
                        tCheck = this.textBoxTaxCodePercentage;
                        lCheck = this.lblTaxCodePercentage;
                        if (oConfigField.Visible == true && oConfigField.ShowControlToUser == true)  // control is visible and to be shown
                        {
                            // The tax code box grows by one pixel and cPanelY follows it, so the
                            // percentage row starts below the taller box.
                            this.txtTaxCode.Height += 1;
                            cPanelY += 1;

                            this.btnTaxCode.Visible = true;
                            // Move the tax code history button
                            pt = new System.Drawing.Point();
                            // The history button is placed 1px above the tax code box and made 1px
                            // taller than it, flush with the panel's right margin.
                            pt.Y = this.txtTaxCode.Location.Y - 1;
                            pt.X = panelMain.Width - this.btnTaxCode.Width - 8;
                            this.btnTaxCode.Location = pt;
                            btnTaxCode.Height = txtTaxCode.Height + 1;

                            // Move the label
                            pt = new System.Drawing.Point();
                            pt.Y = cPanelY + 2;
                            pt.X = 8;
                            lCheck.Location = pt;

                            // The label text comes from the field's display name. For example, a
                            // field named "Tax" gives the label "Tax %".
                            this.lblTaxCodePercentage.Text = oConfigField.Name + " %";

                            // Move the component
                            pt = new System.Drawing.Point();
                            pt.Y = cPanelY;
                            pt.X = cControlStartX;
                            if (m_bUseHeldItemsXAdjustment)
                            {
                                tCheck.Width -= cHeldItemsXAdjustment;
                            }

                            // On the next line the tax code box is narrowed to end 8px before the
                            // history button, so the button must already be positioned here.
                            tCheck.Location = pt;

                            // Resize the tax code text box since the history button is to its right
                            this.txtTaxCode.Width = btnTaxCode.Location.X - tCheck.Location.X - 8;

                            // The percentage box takes the full editor width, because only the tax
                            // code row carries the button.
                            tCheck.Width = panelMain.Width - 8 - cControlStartX;
                            cPanelY = cPanelY + tCheck.Height + 8; // next row is 8px lower
                            tCheck.Visible = true;
                            lCheck.Visible = true;
                        }
                        else // control should be hidden
                        {
                            tCheck.Visible = false;
                            lCheck.Visible = false;
                            btnTaxCode.Visible = false;
                        }
                        tCheck = null;
                        lCheck = null;
                    }

                    // The deposit button shares the deposit row, which has already advanced
                    // cPanelY.
                    if (oConfigField.InternalName.Equals(REQUIRED_DATA_FIELD_DEPOSITRECEIVED))
                    {
                        tCheck = this.txtDepositReceived;
                        lCheck = this.lblDepositReceived;
                        // Visibility depends only on ShowControlToUser and on this pair of
                        // settings; oConfigField.Visible is not consulted. The button shows if
                        // cash deposits are not processed as payments, or if the network is
                        // available.
                        bool bVisible = oConfigField.ShowControlToUser &&
                                        (!appConfig.ProcessCashDepositsAsPayments || appObject.NetworkIsAvailable);
                                       
                            if (bVisible == true)  // control is visible and to be shown
                            {
                                // Move the deposit button
                                pt = new System.Drawing.Point();
                                // Subtracting the box height and the 8px gap from cPanelY recovers
                                // the top of the row just laid out. For example, a row at Y 100
                                // with a 20px box leaves cPanelY at 128, and 128 - 20 - 8 = 100.
                                pt.Y = cPanelY - this.txtDepositReceived.Height - 8;
                                pt.X = panelMain.Width - this.btnEnterDeposit.Width - 8;
                                this.btnEnterDeposit.Location = pt;
                                btnEnterDeposit.Height = tCheck.Height;
                            }                       
                        
                        // The deposit box width on the following line is computed from the
                        // button's current location whether or not the button was moved in this
                        // pass.
                        this.btnEnterDeposit.Visible = bVisible;
                            // Resize the deposit text box since the deposit button is to its right
                            this.txtDepositReceived.Width = btnEnterDeposit.Location.X - tCheck.Location.X - 8;
                        tCheck = null;
                        lCheck = null;
                    }

                    // The ship date exclusion messages button appears only when the ship date row
                    // is shown, the user holds the MayViewShipDateExclusionMessages right, and
                    // ship date restrictions are enabled in the configuration.
                    if (oConfigField.InternalName == REQUIRED_DATA_FIELD_SHIPDATE)
                    {
                        if (oConfigField.Visible == true && oConfigField.ShowControlToUser == true)  // control is visible and to be shown
                        {
                            tCheck = this.dtShipDate;
                            // ValidateSecurity is evaluated before the appConfig null check, and
                            // the && short-circuits on the first false term.
                            bool bVisible = clsUserObject.ValidateSecurity("MayViewShipDateExclusionMessages")
                                            && appConfig != null
                                            && appConfig.UseShipDateRestrictions;

                            if (bVisible == true)  // control is visible and to be shown
                            {
                                this.btnShipDateExclusionMessages.Visible = true;
                                // Move the ship date exclusion message button
                                pt = new System.Drawing.Point();
                                // Uses the same back-calculation as the deposit button to put the
                                // exclusion button on the ship date row at the panel's right edge.
                                pt.Y = cPanelY - this.dtShipDate.Height - 8;
                                pt.X = panelMain.Width - this.btnShipDateExclusionMessages.Width - 8;
                                this.btnShipDateExclusionMessages.Location = pt;
                                btnShipDateExclusionMessages.Height = tCheck.Height;
                                // Resize the ship date since the exclusion message button is to its right
                                this.dtShipDate.Width = btnShipDateExclusionMessages.Location.X - dtShipDate.Location.X - 8;
                            }
                            else if (this.dtNeededBy.Visible == true)
                                this.dtShipDate.Width = this.dtNeededBy.Width;
                            else if (this.dtLoadDate.Visible == true)
                                this.dtShipDate.Width = this.dtLoadDate.Width;
                            else if (this.dtCompletionDate.Visible == true)
                                this.dtShipDate.Width = this.dtCompletionDate.Width;

                            this.btnShipDateExclusionMessages.Visible = bVisible;

                            tCheck = null;
                        }
                        else
                        {
                            // Hides the exclusion button when the ship date row itself is hidden.
                            btnShipDateExclusionMessages.Visible = false;
                        }
                    }

                    // The custom discount box gets its own row under the discount combo when the
                    // field allows custom values and is shown to the user. The cast throws
                    // InvalidCastException if the configured object is not a BaseQuoteHeaderField.
                    if (oConfigField.InternalName == REQUIRED_DATA_FIELD_DISCOUNT)
                    {
                        tCheck = this.textCustomDiscount;
                        lCheck = this.lblDiscountCustom;
                        // Visible is not checked here, only AllowCustom and ShowControlToUser.
                        if (((BaseQuoteHeaderField)oConfigField).AllowCustom && oConfigField.ShowControlToUser == true)  // control is visible and to be shown
                        {
                            this.textCustomDiscount.Visible = true;
                            this.lblDiscountCustom.Visible = true;

                            // Move the label
                            pt = new System.Drawing.Point();
                            pt.Y = cPanelY + 2;
                            pt.X = 8;
                            lCheck.Location = pt;

                            // Move the component
                            pt = new System.Drawing.Point();
                            pt.Y = cPanelY;
                            pt.X = cControlStartX;
                            if (m_bUseHeldItemsXAdjustment)
                            {
                                tCheck.Width -= cHeldItemsXAdjustment;
                            }

                            tCheck.Location = pt;
                            // Unlike the other rows, the custom discount box is not stretched to
                            // the panel width; it keeps its current width apart from the
                            // held-items adjustment.
                            cPanelY = cPanelY + tCheck.Height + 8; // next row is 8px lower
                        }
                        else
                        {
                            this.textCustomDiscount.Visible = false;
                            this.lblDiscountCustom.Visible = false;
                        }
                        tCheck = null;
                        lCheck = null;
                    }

                    if (oConfigField.InternalName == REQUIRED_DATA_FIELD_RUSH)
                    {
                        // The warning appears only when the rush row is shown and rush warnings
                        // are enabled through m_bShowWarningMessageForRushOrders.
                        if (oConfigField.Visible == true && oConfigField.ShowControlToUser == true && m_bShowWarningMessageForRushOrders == true)  // control is visible and to be shown
                        {
                            // The warning icon is loaded from the control's resources only the
                            // first time it is needed. Later layouts reuse the image already on
                            // the label.
                            if (this.lblRushWarning.Image == null)
                            {
                                System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(baseMainControl));
                                this.lblRushWarning.Image = ((System.Drawing.Image)(resources.GetObject("lblRushWarning.Image")));
                            }
                            lblRushWarning.Visible = true;
                            // When the configured message is null or empty, the label keeps
                            // whatever text it already had.
                            string sMessage = appConfig.WarningMessageForRushOrders;
                            if (sMessage != null && sMessage.Length > 0)
                            {
                                sMessage = "       " + sMessage;
                                lblRushWarning.Text = sMessage;
                            }

                            // The warning is right-aligned against the whole control's width, not
                            // panelMain's, using the label's preferred width. For example, a 600px
                            // control with a 200px label puts the label at X 392.
                            int iLabelXLocation = this.Width - 8 - lblRushWarning.PreferredWidth;
                            this.lblRushWarning.Location = new System.Drawing.Point(iLabelXLocation, comboRush.Location.Y + 8);
                            // The rush combo fills the space up to 8px before the warning.
                            // Continuing the example, with the combo at X 128 its width becomes
                            // 392 - 128 - 8 = 256.
                            comboRush.Width = lblRushWarning.Location.X - comboRush.Location.X - 8;

                            if (m_bUseHeldItemsXAdjustment)
                            {
                                comboRush.Width -= cHeldItemsXAdjustment;
                            }
                        }
                        else // label should be hidden
                        {
                            // Without the warning, the rush combo matches the shipping method
                            // combo's width, whatever that was last set to.
                            this.lblRushWarning.Visible = false;
                            comboRush.Width = this.comShippingMethod.Width;

                            if (m_bUseHeldItemsXAdjustment)
                            {
                                comboRush.Width -= cHeldItemsXAdjustment;
                            }
                        }

                    }
                }
            }

            // After all rows, panelMain's height becomes the final cPanelY. The following panels
            // are then positioned at the left edge starting at that Y.
            pt = new System.Drawing.Point();
            pt.Y = cPanelY;
            pt.X = 0;
            panelMain.Height = cPanelY;
            // The sold-to panel is stacked first only when m_bQuoteDataHere is set; the custom
            // control panel then goes below it, or directly at cPanelY otherwise.
            if (m_bQuoteDataHere)
            {
                panelSoldTo.Location = pt;
                pt.Y += panelSoldTo.Height;
            }
            panelCustomControl.Location = pt;

        }

        /// <summary>
        /// Constructs a Sorted list of BaseQuoteHeaderField controls sorted by position/always seen first
        /// </summary>
        /// <returns></returns>
        private List<BaseQuoteHeaderFieldWriteable> GetSortedData()
        {
            List<BaseQuoteHeaderFieldWriteable> Sorted = new List<BaseQuoteHeaderFieldWriteable>();

            foreach (ZALDETIA.ApplicationConfiguration.BaseQuoteHeaderFieldWriteable fld in ConfigValues.Values)
            {
                Sorted.Add(fld);
            }
            // Copies ConfigValues.Values into a new list, so sorting never reorders the
            // dictionary. List.Sort uses the default comparer and throws InvalidOperationException
            // if the element type provides no comparison.
            Sorted.Sort();
            return Sorted;
        }


        /// <summary>
        /// Refills the branch combo with local ShippingBranch items copied from the library
        /// objects, keeping only Name and ID. A null list leaves the combo empty.
        /// </summary>
        private void LoadShippingBranches(ShippingBranchList ShippingBranches)
        {
            comboBranch.BeginUpdate();
            comboBranch.Items.Clear();

            if (!(ShippingBranches == null))
            {
                foreach (CommonLibrary.ShippingBranch branch in ShippingBranches)
                {
                    ShippingBranch sbranch = new ShippingBranch();
                    sbranch.Name = branch.Name;
                    sbranch.ID = branch.ShippingBranchID;
                    comboBranch.Items.Add(sbranch);
                }
            }

            comboBranch.EndUpdate();

            // The programming point gets the first chance to pick a branch. The fallback selection
            // below runs only when the hook declines or returns an ID that matches no item.
            bool selectedProgrammingPointBranch = false;

            if (m_oProgrammingPoints != null)
            {
                GetDefaultShippingBranchIdForQuoteParam oParam = new GetDefaultShippingBranchIdForQuoteParam(this.oQuote, appObject);
                if (m_oProgrammingPoints.GetDefaultShippingBranchIdForQuote(oParam))
                {
                    selectedProgrammingPointBranch = SelectShippingBranch(oParam.ShippingBranchId);
                }
            }

            // If SetBlankAnswer returns false and at least one branch exists, the first branch is
            // selected.
            if (!selectedProgrammingPointBranch)
            {
                //This is here to add a blank row to the Shipping Branch list if necessary in addition to setting the selected index
                if (!SetBlankAnswer(comboBranch))
                {
                    if (comboBranch.Items.Count > 0)
                    {
                        comboBranch.SelectedIndex = 0;
                    }
                }
            }
        }

        /// <summary>
        /// Builds one item per SiteMeasurementStatuses enum value, in the order Enum.GetValues
        /// returns them.
        /// </summary>
        private void LoadSiteMeasurementStatuses()
        {
            comboSiteMeasureStatus.BeginUpdate();
            comboSiteMeasureStatus.Items.Clear();
            foreach (CommonLibrary.Quotation.SiteMeasurementStatuses status in Enum.GetValues(typeof(CommonLibrary.Quotation.SiteMeasurementStatuses)))
            {
                SiteMeasurementStatus statusElement = new SiteMeasurementStatus();
                // The item ID is the enum member's underlying integer, and its Name is the member
                // name.
                statusElement.ID = Convert.ToInt32(status);
                statusElement.Name = status.ToString();
                comboSiteMeasureStatus.Items.Add(statusElement);
            }

            //This is here to add a blank row to the site measure statuses if necessary in addition to setting the selected index
            if (!SetBlankAnswer(comboSiteMeasureStatus))
            {
                if (comboSiteMeasureStatus.Items.Count > 0)
                {
                    comboSiteMeasureStatus.SelectedIndex = 0;
                }
            }
            // EndUpdate comes after the default selection here, unlike the branch list, which ends
            // its update before selecting.
            comboSiteMeasureStatus.EndUpdate();
        }

        /// <summary>
        /// Replaces the expandable field choices without choosing a selection. A null list throws
        /// NullReferenceException in the foreach.
        /// </summary>
        private void LoadExpandableFieldValues(List<CommonLibrary.QuoteHeaderExpandableField> QuoteHeaderExpandableFields)
        {
            comboBoxQuoteHeaderExpandableField.BeginUpdate();
            comboBoxQuoteHeaderExpandableField.Items.Clear();
            foreach (CommonLibrary.QuoteHeaderExpandableField item in QuoteHeaderExpandableFields)
            {
                comboBoxQuoteHeaderExpandableField.Items.Add(item);
            }
            comboBoxQuoteHeaderExpandableField.EndUpdate();
        }

        /// <summary>
        /// Refills the promotion combo. A placeholder with an empty name and ID 0 always comes
        /// first, even when there is no quote or the list is null.
        /// </summary>
        private void LoadPromotions(PromotionList promotions)
        {
            cmbPromotion.BeginUpdate();
            cmbPromotion.Items.Clear();

            //because the first element of the list is always the default one
            CommonLibrary.Promotion selectOneRec = new CommonLibrary.Promotion();
            selectOneRec.Name = string.Empty;
            selectOneRec.ID = 0;
            cmbPromotion.Items.Add(selectOneRec);

            // Real promotions are added, and a selection is made, only when both a quote and a
            // promotion list exist.
            if (oQuote != null && promotions != null)
            {
                if (promotions.Count > 0)
                {
                    foreach (Promotion promotion in promotions)
                    {
                        cmbPromotion.Items.Add(promotion);
                    }
                }

                // The fallback index 0 selects the empty placeholder, not the first real
                // promotion.
                if (!SetBlankAnswer(cmbPromotion))
                {
                    if (cmbPromotion.Items.Count > 0)
                    {
                        cmbPromotion.SelectedIndex = 0;
                    }
                }
            }
            cmbPromotion.EndUpdate();
        }

        /// <summary>
        /// Refills the sales terms combo. With no quote or a null list the combo is left empty and
        /// nothing is selected.
        /// </summary>
        private void LoadSalesTerms(PayTermsList ClientPayTerms)
        {
            comboSalesTerms.BeginUpdate();
            comboSalesTerms.Items.Clear();

            if ((oQuote != null) && (ClientPayTerms != null))
            {

                if (ClientPayTerms.Count > 0)
                {
                    foreach (PayTerms PayTerm in ClientPayTerms)
                    {
                        comboSalesTerms.Items.Add(PayTerm);
                    }
                }

                //This is here to add a blank row to the Sales Terms if necessary in addition to setting the selected index
                if (!SetBlankAnswer(comboSalesTerms))
                {
                    if (comboSalesTerms.Items.Count > 0)
                    {
                        comboSalesTerms.SelectedIndex = 0;
                    }
                }
            }
            comboSalesTerms.EndUpdate();
        }

        private void LoadShippingZones(ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList ShippingZones)
        {
            comboShippingZone.BeginUpdate();
            comboShippingZone.Items.Clear();


            // No null check is made here, so a null zone list throws NullReferenceException.
            foreach (ZALDETIA.CommonLibrary.Scheduling.ShippingZone ZoneType in ShippingZones)
            {
                comboShippingZone.Items.Add(ZoneType);
            }


            //This is here to add a blank row to the Shipping Zone List if necessary in addition to setting the selected index
            if ((comboShippingZone.Items.Count > 0) && !SetBlankAnswer(comboShippingZone))
            {
                // This runs only when at least one zone was added. Because of the &&
                // short-circuit, SetBlankAnswer is not called at all for an empty list.
                comboShippingZone.SelectedIndex = 0;
            }
            comboShippingZone.EndUpdate();
        }

        /// <summary>
        /// Refills the sales rep combo, keeping only active reps plus the quote's current rep if
        /// that rep is inactive. It then selects a default by a fixed priority.
        /// </summary>
        private void LoadSalesPeople(SalesRepList SalesReps, Guid ClientDefaultSalesRepID)
        {

            comboSalesPerson.BeginUpdate();
            comboSalesPerson.Items.Clear();

            if ((oQuote != null) && (SalesReps != null))
            {
                // The inactive rep is reset on each load, so it refers only to the rep found in
                // this pass.
                m_oInactiveSalesRep = null;
                foreach (SalesRep repC in SalesReps)
                {
                    // A rep is shown when its Active code is empty or equals the configured active
                    // code. Otherwise it is shown only if it is the rep already on the quote,
                    // matched by SalesRepCode.
                    bool showRep = false;
                    if (string.IsNullOrEmpty(repC.Active)  // never opened before
                        || repC.Active == appConfig.ActiveSalesRepCode.ToString()) // open previously
                    {
                        // these reps should always be shown
                        showRep = true;
                    }
                    else if (!string.IsNullOrEmpty(oQuote.SalesRepCode) && oQuote.SalesRepCode == repC.SalesRepCode)
                    {
                        // this rep is inactive, but is not normally shown.  This quote was previously assigned to one so leave as is.
                        showRep = true;
                        this.m_oInactiveSalesRep = repC;
                    }
                    if (showRep)
                    {
                        comboSalesPerson.Items.Add(repC);
                    }
                }

                // Selection priority: the logged-in user's own sales rep ID, then the client's
                // default rep ID, then the first item if SetNonDefaultSalesRep is on.
                bool bSelectionMade = false;

                if ((comboSalesPerson.Items.Count > 0) && !SetBlankAnswer(comboSalesPerson))
                {
                    // Guid.Empty means the user has no sales rep, so the user-based search is
                    // skipped.
                    if (appObject.User.SalesRepID != Guid.Empty)
                    {
                        foreach (SalesRep oElem in comboSalesPerson.Items)
                        {
                            if (oElem.SalesRepID == appObject.User.SalesRepID)
                            {
                                comboSalesPerson.SelectedItem = oElem; // BaseObject should be selected in list
                                bSelectionMade = true;
                                break;
                            }
                        }
                    }
                    if (!bSelectionMade && ClientDefaultSalesRepID != Guid.Empty)
                    {
                        foreach (SalesRep oElem in comboSalesPerson.Items)
                        {
                            if (oElem.SalesRepID == ClientDefaultSalesRepID)
                            {
                                comboSalesPerson.SelectedItem = oElem; // BaseObject should be selected in list
                                bSelectionMade = true;
                                break;
                            }
                        }
                    }

                    // If neither ID matches and SetNonDefaultSalesRep is off, the combo is left
                    // without a selection.
                    if (!bSelectionMade && (appConfig.SetNonDefaultSalesRep))
                    {
                        comboSalesPerson.SelectedIndex = 0;
                    }

                    // Adds whatever item is selected at this point to the commissions list.
                    if (m_oCommissionsSalesList != null)//Add the currently selected SalesRep
                    {
                        m_oCommissionsSalesList.Add((SalesRep)comboSalesPerson.SelectedItem);
                    }
                }
            }

            comboSalesPerson.EndUpdate();
        }

        /// <summary>
        /// Applies the client's default branch from the shipping data, then lets the programming
        /// point override it. The hook runs last, so its branch wins when it returns one that
        /// matches an item.
        /// </summary>
        private void LoadDefaultBranch()
        {
            DataSet oDataSet = GetClientShippingDS();
            if (oDataSet != null)
            {
                if (oDataSet.Tables[0].Rows.Count > 0)
                {
                    // Only the first row of the first table is read. The ID is parsed from its
                    // string form, which throws FormatException if the value is not a GUID.
                    if (!oDataSet.Tables[0].Rows[0].IsNull("ShippingBranchID"))
                    {
                        if (!SetBlankAnswer(comboBranch))
                            SelectShippingBranch(new System.Guid(oDataSet.Tables[0].Rows[0]["ShippingBranchID"].ToString()));
                    }
                }
            }

            // Unlike LoadShippingBranches, this hook runs even when a client branch was already
            // selected.
            if (m_oProgrammingPoints != null)
            {
                GetDefaultShippingBranchIdForQuoteParam oParam = new GetDefaultShippingBranchIdForQuoteParam(this.oQuote, appObject);
                if (m_oProgrammingPoints.GetDefaultShippingBranchIdForQuote(oParam))
                {
                    SelectShippingBranch(oParam.ShippingBranchId);
                }
            }
        }

        /// <summary>
        /// Linear search of the combo items by ID. It selects and returns true on the first match;
        /// on no match it returns false and leaves the current selection unchanged.
        /// </summary>
        private bool SelectShippingBranch(Guid shippingBranchId)
        {
            bool isSelected = false;
            foreach (ShippingBranch oBranch in comboBranch.Items)
            {
                if (oBranch.ID == shippingBranchId)
                {
                    comboBranch.SelectedItem = oBranch;
                    return true;
                }
            }
            return isSelected;
        }

        /// <summary>
        /// Copies the client's drop number from the first shipping row into the text box. An empty
        /// or null result leaves the existing text in place.
        /// </summary>
        private void LoadDefaultDropNumber()
        {

            DataSet oDataSet = GetClientShippingDS();
            if (oDataSet != null)
            {
                if (oDataSet.Tables[0].Rows.Count > 0)
                {
                    // The column name is the same constant used as the field's internal name. The
                    // cast throws InvalidCastException if the stored value is not a string.
                    if (!oDataSet.Tables[0].Rows[0].IsNull(REQUIRED_DATA_FIELD_DROPNUMBER))
                    {
                        textDropNumber.Text = (string)oDataSet.Tables[0].Rows[0][REQUIRED_DATA_FIELD_DROPNUMBER];
                        return;
                    }
                }
            }
        }

        private void LoadDefaultZone()
        {
            // When SetBlankAnswer returns true the zone is not defaulted at all.
            if (SetBlankAnswer(comboShippingZone))
                return;

            DataSet oDataSet = GetClientShippingDS();
            if (oDataSet != null)
            {
                if (oDataSet.Tables[0].Rows.Count > 0)
                {
                    if (!oDataSet.Tables[0].Rows[0].IsNull("ShipZone"))
                    {
                        foreach (ZALDETIA.CommonLibrary.Scheduling.ShippingZone oElem in comboShippingZone.Items)
                        {
                            // Zones are matched to the client's ShipZone by exact, case-sensitive
                            // name equality, and only the first match is used.
                            if (oElem.Name == (string)oDataSet.Tables[0].Rows[0]["ShipZone"])
                            {
                                comboShippingZone.SelectedItem = oElem;// BaseObject should be selected in list
                                // The quote's zone ID changes only when the matched zone has a
                                // real ID that differs from the quote's current one.
                                if (oElem.ShippingZoneID != Guid.Empty && oElem.ShippingZoneID != oQuote.ShippingZoneID)
                                {
                                    oQuote.ShippingZoneID = oElem.ShippingZoneID;
                                    // The zone-or-method hook fires only when a shipping method is
                                    // already set on the quote. It receives the new zone, the
                                    // method, the quote, the app object and the
                                    // RefreshSetupCharges callback.
                                    if (oQuote.ShippingMethodID != Guid.Empty && m_oProgrammingPoints != null)
                                    {
                                        ProgrammingPoints.BrireLorpingZoneOrMethodChanged oParam = new WeltaRia.ProgrammingPoints.BrireLorpingZoneOrMethodChanged(
                                         this.oQuote.ShippingZoneID,
                                         this.oQuote.ShippingMethodID,
                                         this.oQuote,
                                         this.appObject,
                                         this.RefreshSetupCharges,
                                         string.Empty);
                                        m_oProgrammingPoints.BrireLorpingZoneChanged(oParam);

                                    }
                                }
                                // AfterFieldValueChange runs for any name match, even when the
                                // quote's zone ID was left unchanged.
                                AfterFieldValueChange(comboShippingZone);
                                return;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the discount list from an encrypted XML file next to the assembly, then appends
        /// a custom entry if the discount field allows custom values.
        /// </summary>
        private void LoadDiscounts()
        {
            comboDiscount.Items.Clear();
            string discountsData = null;
            // find the assembly path for the user control.
            string asmPath = typeof(baseMainControl).Assembly.Location;
            // Keeps only the folder of the assembly, dropping the file name.
            asmPath = System.IO.Path.GetDirectoryName(asmPath);
            // When the application object exists and has a non-empty DebugAppPath, that folder
            // replaces the assembly folder as the file location.
            if ((appObject != null))
            {
                if (!string.IsNullOrEmpty(appObject.AppConfig.DebugAppPath))
                {
                    asmPath =  appObject.AppConfig.DebugAppPath;
                }
            }

            // If the file is missing, discountsData stays null and no price codes are loaded; the
            // custom entry may still be added.
            string xmlFileWithEncryptedDiscounts = asmPath + @"\Discounts.xml.enc";
            if(File.Exists(xmlFileWithEncryptedDiscounts))
            {
                discountsData = new Encryption().Decrypt(xmlFileWithEncryptedDiscounts);
            }
            if (discountsData != null)
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(discountsData);
                // Invariant culture makes the Value text parse with a dot decimal separator on any
                // locale, so "12.5" reads as 12.5.
                IFormatProvider cultureInfo = CultureInfo.InvariantCulture;

                foreach (XmlNode oN in doc.DocumentElement)
                {
                    PriceCode oPrice = new PriceCode();
                    // Each child element of the document root must contain both Value and Name
                    // children; a missing one makes SelectSingleNode return null and the access
                    // throw.
                    oPrice.fDiscount = float.Parse(oN.SelectSingleNode("Value").InnerText, cultureInfo);
                    oPrice.sPriceCode = oN.SelectSingleNode("Name").InnerText;
                    comboDiscount.Items.Add(oPrice);
                }
            }
            // The custom entry is always last and is marked by fDiscount -1 and bCustom true
            // rather than by a real discount value.
            if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_DISCOUNT) && ((BaseQuoteHeaderField)ConfigValues[REQUIRED_DATA_FIELD_DISCOUNT]).AllowCustom)  // is 'User Custom' an option for discounts?
            {
                PriceCode oPrice = new PriceCode();
                oPrice.fDiscount = -1;
                oPrice.sPriceCode = sCustom;
                oPrice.bCustom = true;
                comboDiscount.Items.Add(oPrice);
            }
            // bLoading stays set only around the default selection, and it is cleared again once
            // that selection is done.
            bLoading = true; // ignore SelectedIndexChanged event if called from this method
            if (!SetBlankAnswer(comboDiscount))
                if (comboDiscount.Items.Count > 0)
                {
                    comboDiscount.SelectedIndex = 0;
                }
            bLoading = false;
        }

    }
}
