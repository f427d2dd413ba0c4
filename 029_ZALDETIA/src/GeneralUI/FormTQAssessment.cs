/*
 * Shows, read-only, the assessment details recorded for one quotation line item. The constructor
 * wires up F1 help, stores the line item, icon and application object, and then fills the text
 * boxes at once through LoadTQAssessmentFields, so no further setup call is needed. Tablet
 * information supplies the location, line number and product type, and the quantity comes from the
 * line item itself. The takeoff data is a list of named values whose names pick the box each value
 * goes to. The close button only closes the form.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.GeneralUI.GeneralUIResources;
using System;
using System.Drawing;
using System.Windows.Forms;
using CommonLibrary = ZALDETIA.CommonLibrary;

namespace ZALDETIA.GeneralUI
{
    public partial class FormTQAssessment : Form
    {
        /// <summary>
        /// Help File Name
        /// </summary>
        private const string HELP_FILE_NAME = "CalnoVio.chm";

        /// <summary>
        /// Help Topic
        /// </summary>
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

        /// <summary>
        /// The line item whose data is shown; LoadTQAssessmentFields reads its TouchQuote and
        /// Quantity, so it must be set before that call.
        /// </summary>
        CommonLibrary.Quotation.clsLineItemMaster m_oLineItemMaster = null;
        /// <summary>
        /// May be null, in which case the product type lookup is skipped.
        /// </summary>
        private clsApplicationObject m_AppObject;
        private HelpProvider m_oHelpProvider = null;

        public FormTQAssessment(System.Drawing.Icon icon, CommonLibrary.Quotation.clsLineItemMaster oSelLIM, clsApplicationObject appObject)
        {
            InitializeComponent();
            m_oHelpProvider = new HelpProvider();
            this.HelpButton = true;
            m_oHelpProvider.HelpNamespace = HELP_FILE_NAME;
            m_oHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            m_oHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            m_oHelpProvider.SetShowHelp(this, true);

            // These assignments come before LoadTQAssessmentFields because it reads both fields.
            m_oLineItemMaster = oSelLIM;
            this.Icon = icon;
            m_AppObject = appObject;
            LoadTQAssessmentFields();
        }

        private void LoadTQAssessmentFields()
        {
            if (m_oLineItemMaster.TouchQuote.TabletInformation != null)
            {
                tbxLocation.Text = m_oLineItemMaster.TouchQuote.TabletInformation.Location;
                tbxLineNumber.Text = m_oLineItemMaster.TouchQuote.TabletInformation.LineNumber.ToString();

                // The product type name comes from the remote database when that access is
                // available. If it is not, or the lookup returns an empty string, the raw product
                // type number is shown as its WBCProductType enum name, or as the number itself
                // when no member matches.
                if (m_AppObject != null && m_AppObject.RemoteDataAccessSQL != null)
                    tbxProductType.Text = m_AppObject.RemoteDataAccessSQL.GetWBCProductTypes(m_AppObject.AppConfig.DSNParadigmPlusUserData, m_oLineItemMaster.TouchQuote.TabletInformation.WBCProductType);
                
                tbxQuantity.Text = m_oLineItemMaster.Quantity.ToString();

                // in case the product name can not be found, then show the product
                // type name
                if (string.IsNullOrEmpty(tbxProductType.Text))
                    tbxProductType.Text = ((CommonLibrary.WBCProductType)m_oLineItemMaster.TouchQuote.TabletInformation.WBCProductType).ToString();
            }

            if (m_oLineItemMaster.TouchQuote.TakeoffData != null)
            {
                // Names are compared ignoring case, a name seen twice overwrites the earlier
                // value, and unknown names are skipped.
                foreach (CommonLibrary.Quotation.TouchQuoteLineItemMasterTakeoffData tqd in m_oLineItemMaster.TouchQuote.TakeoffData)
                {
                    if ("ItemName".Equals(tqd.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        tbxItemName.Text = tqd.StringValue;
                    }
                    else if ("Width".Equals(tqd.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        // N2 gives two decimals with group separators in the current culture, so
                        // 1234.5 shows as 1,234.50 under an English culture.
                        tbxWidth.Text = tqd.NumericValue.ToString("N2");
                    }
                    else if ("Height".Equals(tqd.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        tbxHeight.Text = tqd.NumericValue.ToString("N2");
                    }
                    else if ("NumberWide".Equals(tqd.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        // The cast truncates toward zero, so 2.9 shows as 2.
                        tbxNumberWide.Text = ((int)tqd.NumericValue).ToString();
                    }
                    else if ("PreexistingConditions".Equals(tqd.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        tbxPreexistingConditions.Text = tqd.StringValue;
                    }
                    else if ("Notes".Equals(tqd.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        tbxNotes.Text = tqd.StringValue;
                    }
                    else if ("Floor".Equals(tqd.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        tbxFloor.Text = tqd.StringValue;
                    }
                    else if ("MeasurementEntryType".Equals(tqd.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        // Codes 0 to 3 each pick a label; any other code leaves the box empty.
                        switch ((int)tqd.NumericValue)
                        {
                            case 0:
                                tbxMeasurementType.Text = Strings.FrameSize;
                                break;
                            case 1:
                                tbxMeasurementType.Text = Strings.Masonry;
                                break;
                            case 2:
                                tbxMeasurementType.Text = Strings.RoughOpening;
                                break;
                            case 3:
                                tbxMeasurementType.Text = Strings.BrickMould;
                                break;
                            default:
                                break;
                        }
                    }
                }
            }

        }

        /// <summary>
        /// btnClose is also the form's Accept and Cancel button with result Cancel, so Enter and
        /// Esc close the form the same way.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
