/*
 * Gathers the display and editing options for a quote's line item control: which price columns
 * show, which prices can be edited, comment rules, the view and context, icons and image style. It
 * builds on the quote-level base parameters from the application object and quote, and sets a few
 * defaults in the constructor. It also works out lazily whether a custom WPF line control is
 * configured.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class LineItemControlSettings : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// The values are not contiguous, and casts between this enum and int depend on them, so
        /// renumbering an existing member changes what stored or passed integers mean.
        /// </summary>
        public enum LineItemControlContexts
        {
            Primary = 0,
            ViewTemplateQuote = 1,
            AssessmentGrid = 2,
            // Named by 009 (WeltaRia.ClientApplication).
            AssessmentGridWPF = 6
        }

        /// <summary>
        /// Only the properties set here start as true or with a non-default value; every other bool
        /// starts false, every other reference starts null, and MaxCommentLength starts at zero.
        /// </summary>
        public LineItemControlSettings(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
            // ToArgb packs alpha, red, green and blue into one int, alpha in the top byte. For an
            // opaque color the alpha is 0xFF, so the int is negative, and the "x" format prints
            // its two's-complement bits as eight lowercase hex digits after the "0x" prefix.
            UserEnteredPartColor = "0x" + Color.Beige.ToArgb().ToString("x");
            ListPriceVisible = true;
            CustomerPriceVisible = true;
            LineItemControlView = LineItemControlViews.SkuMasterView;
            ShowLineItemChildren = true;
            // Resets the cached answer so ValidSettingsForCustomWPFControl works it out from
            // configuration on first read.
            m_bValidSettingsForCustomWPFControl = null;
            ShowPromotionalCustomerPricing = false;
            LineItemMasterBrandIcons = new List<Guid>();
            SpecialOrderBeforePricingSetDisplayTBD = SpecialOrderBeforePricingSetDisplayTBD.AlwaysTBD;
            UseWireFrameForImage = true;
        }

        public LineItemControlContexts Context { get; set; }

        /// <summary>
        /// Three states: null means not yet worked out, while true or false is the cached answer
        /// from the application configuration.
        /// </summary>
        private bool? m_bValidSettingsForCustomWPFControl;
        /// <summary>
        /// With no AppObject this returns false without caching, so a later read can still compute.
        /// Otherwise the first read caches true only when both the custom control assembly and
        /// class names are non-empty. Later reads return that cached value even if the
        /// configuration changes afterwards.
        /// </summary>
        public bool ValidSettingsForCustomWPFControl
        {
            get
            {
                if (AppObject == null)
                {
                    return false;
                }
                else if (m_bValidSettingsForCustomWPFControl.HasValue)
                {
                    return m_bValidSettingsForCustomWPFControl.Value;
                }
                else if (!string.IsNullOrEmpty(AppObject.AppConfig.WPFCustomLineItemControlAssembly) && !string.IsNullOrEmpty(AppObject.AppConfig.WPFCustomLineItemControlClass))
                {
                    m_bValidSettingsForCustomWPFControl = true;
                }
                else
                {
                    m_bValidSettingsForCustomWPFControl = false;
                }

                return m_bValidSettingsForCustomWPFControl.Value;
            }
        }

        public AProgrammingPoints ProgrammingPoints { get; set; }
        public bool LeadTimeVisible { get; set; }
        public bool CommentVisible { get; set; }
        public bool CommentLocked { get; set; }
        public string CommentHeaderName { get; set; }
        public int MaxCommentLength { get; set; }
        public bool DlrCustomPriceVisible { get; set; }
        public bool CtrCustomPriceVisible { get; set; }
        public bool EditMfrPrice { get; set; }
        public bool EditDlrPrice { get; set; }
        public bool EditCtrPrice { get; set; }
        public bool EditCustomLIQuantity { get; set; }
        public bool ColorUserEnteredParts { get; set; }
        public bool PKVersionVisible { get; set; }
        public System.Drawing.Color QuantityColor { get; set; }
        public bool ShowExtraIcons { get; set; }
        public bool HideManufacturerPricesOnLIControl { get; set; }
        public bool ShowFirstLIOnly { get; set; }
        public bool UseCustomerListPriceCodes { get; set; }
        public bool AlwaysHideCustomerPriceForQuote { get; set; }
        public ConfiguratorStructList Configurators { get; set; }
        public LineItemAndLineItemMasterImagesList LineItemAndLineItemMasterImages { get; set; }
        public bool HideCustomerPricing { get; set; }
        /// <summary>
        /// Only the constructor sets this, so it always holds the hex text built there.
        /// </summary>
        public string UserEnteredPartColor { get; private set; }
        public bool ListPriceVisible { get; set; }
        public bool DealerPriceVisible { get; set; }
        public bool ManufacturerPriceVisible { get; set; }
        public bool CustomerPriceVisible { get; set; }
        public SpecialOrderBeforePricingSetDisplayTBD SpecialOrderBeforePricingSetDisplayTBD { get; set; }
        public bool OnlyDisplayCustomerPriceOnLIControl { get; set; }

        public bool DisableHidePricingButtonOnLIControl { get; set; }

        public LineItemControlViews LineItemControlView { get; set; }

        public bool ZeroLinesIsNotAnError { get; set; }

        public bool ShowLineItemChildren { get; set; }

        public bool ShowRemakeIcon { get; set; }

        // This is only intended for E1 at the moment.
        // Should only ever be used in conjunction with the
        // LineItemControlLineControl type: E1LineQuantityControl
        public bool ShowPromotionalCustomerPricing { get; set; }

        public bool ShowRejectedColumn { get; set; }

        // Displays a list of icons associated 
        // with a given GUID with the line item master.  External systems can
        // inject icons into the list.
        public List<Guid> LineItemMasterBrandIcons { get; set; }
        public bool UseWireFrameForImage { get; set; }

        public bool ShowSKUIdentifierColumn { get; set; }
    }
}
