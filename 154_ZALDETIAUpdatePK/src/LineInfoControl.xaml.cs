/*
 * Builds the view for one UpdatePKResult: a header row followed by a vertical stack of
 * LineInfoDetailsControl sections, one per attribute-change group and one each for pricing
 * changes, promotion changes, limitations and errors, each added only when its collection is
 * non-empty. The constructor applies styles from the shared style dictionary, then hides either
 * the price-difference column or a dummy border depending on the extra-price flag, and only then
 * calls SetResult. Each section receives this control as its host, together with the same styles
 * and flag, so its columns line up with this header and it can forward mouse events back here.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.UpdatePK
{
    /// <summary>
    /// Interaction logic for LineInfoControl.xaml
    /// </summary>
    public partial class LineInfoControl : UserControl
    {
        #region Fields
        /// <summary>
        /// The result shown by this control, kept alongside the styles and flag that every child
        /// section is built with.
        /// </summary>
        private UpdatePKResult m_oResult;
        private UpdatePKStyleDictionary m_dicStyles;
        private bool m_bShowExtraPriceFields;
        #endregion

        #region Constructors

        public LineInfoControl(UpdatePKResult result, UpdatePKStyleDictionary styles, bool showExtraPriceFields)
        {
            InitializeComponent();

            m_oResult = result;
            m_dicStyles = styles;

            tbName.Style
                = tbOldValue.Style
                = tbNewValue.Style
                = tbPriceDifference.Style
                = m_dicStyles["DetailHeaderText"];

            m_bShowExtraPriceFields = showExtraPriceFields;
            // Hidden alone still reserves layout space, so the grid column width is also set to
            // zero to remove the gap; with the flag on, the placeholder border is hidden instead.
            if (!showExtraPriceFields)
            {
                brdPriceDifference.Visibility = Visibility.Hidden;
                colPriceDifference.Width = new GridLength(0.0);
            }
            else
            {
                brdDummy.Visibility = Visibility.Hidden;
            }

            tbAttributes.Style = m_dicStyles["LineNumberData"];

            // Runs last because the child sections read m_dicStyles and m_bShowExtraPriceFields,
            // which must already be assigned.
            this.SetResult(result);
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// A null result leaves the header visible with no details added.
        /// </summary>
        private void SetResult(UpdatePKResult result)
        {
            if (result != null)
            {
                // Starts collapsed and hidden and only reveals them when there is data, so a
                // result with only promotions, limitations or errors shows no header row.
                brdTopRow.Visibility = Visibility.Collapsed;
                tbAttributes.Visibility = Visibility.Hidden;

                if (result.AttributeChanges.Count > 0 || result.PricingChanges.Count > 0)
                {
                    brdTopRow.Visibility = Visibility.Visible;

                    if (result.AttributeChanges.Count > 0)
                    {
                        tbAttributes.Visibility = Visibility.Visible;
                    }
                }

                // Each attribute key becomes its own section titled with that key, in the
                // dictionary's enumeration order, ahead of the fixed pricing, promotion,
                // limitation and error sections.
                foreach (KeyValuePair<string, List<AttributeChange>> detail in result.AttributeChanges)
                {
                    LineInfoDetailsControl ctlChanges
                        = this.CreateDetailsControl(UpdatePKDetailTypes.AttributeChange, detail.Key, detail.Value);
                    stackPanelDetails.Children.Add(ctlChanges);
                }
                if (result.PricingChanges.Count > 0)
                {
                    LineInfoDetailsControl ctlPricingChanges
                        = this.CreateDetailsControl(UpdatePKDetailTypes.PricingChange, resources.Strings.Pricing, result.PricingChanges);
                    stackPanelDetails.Children.Add(ctlPricingChanges);
                }
                if (result.PromotionChanges.Count > 0)
                {
                    LineInfoDetailsControl ctlPromotionChanges
                        = this.CreateDetailsControl(UpdatePKDetailTypes.PromotionChange, resources.Strings.Promotions, result.PromotionChanges);
                    stackPanelDetails.Children.Add(ctlPromotionChanges);
                }
                if (result.Limitations.Count > 0)
                {
                    LineInfoDetailsControl ctlLimitations
                        = this.CreateDetailsControl(UpdatePKDetailTypes.Limitation, resources.Strings.Limitations, result.Limitations);
                    stackPanelDetails.Children.Add(ctlLimitations);
                }
                if (result.Errors.Count > 0)
                {
                    LineInfoDetailsControl ctlErrors
                        = this.CreateDetailsControl(UpdatePKDetailTypes.Error, resources.Strings.Errors, result.Errors);
                    stackPanelDetails.Children.Add(ctlErrors);
                }
            }
        }

        /// <summary>
        /// The list is passed as object, and the section casts it according to type, so the list's
        /// element type must match the detail type given here.
        /// </summary>
        private LineInfoDetailsControl CreateDetailsControl(UpdatePKDetailTypes type, string name, object detailList)
        {
            return new LineInfoDetailsControl(type, name, detailList, this, m_dicStyles, m_bShowExtraPriceFields);
        }

        #endregion
    }
}
