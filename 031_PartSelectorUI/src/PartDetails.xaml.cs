/*
 * Detail view for a single part. Its constructor builds the XAML elements, then fills the no-image
 * placeholder and every field label with text from the Strings resource class rather than from the
 * markup.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;

namespace PartSelectorUI
{
    public partial class PartDetails : UserControl
    {
        public PartDetails()
        {
            // InitializeComponent assigns the named TextBlock fields, so it must run before they
            // are given text; touching them earlier throws a NullReferenceException.
            InitializeComponent();
            this.textBlockNoImage.Text = PartSelectorUI.resources.Strings.NoImageDisplay;
            this.textBlockPartNumberLabel.Text = PartSelectorUI.resources.Strings.PartNumberAbbr;
            this.textBlockDescriptionLabel.Text = PartSelectorUI.resources.Strings.Description;
            this.textBlockBrandLabel.Text = PartSelectorUI.resources.Strings.Brand;
            this.textBlockCatalogLabel.Text = PartSelectorUI.resources.Strings.Catalog;
            this.textBlockUOMLabel.Text = PartSelectorUI.resources.Strings.UnitOfMeasure;
            this.textBlockLeadTimeLabel.Text = PartSelectorUI.resources.Strings.LeadTime;
            this.textBlockAvailableDateLabel.Text = PartSelectorUI.resources.Strings.AvailableDate;
            this.textBlockManufacturingDateLabel.Text = PartSelectorUI.resources.Strings.EndMfgDate;
            this.textBlockObsoleteDateLabel.Text = PartSelectorUI.resources.Strings.ObsoleteDate;
            this.textBlockCutLengthLabel.Text = PartSelectorUI.resources.Strings.CutLength;
            this.textBlockPriceLabel.Text = PartSelectorUI.resources.Strings.Price;
            this.textBlockQuantityLabel.Text = PartSelectorUI.resources.Strings.Quantity;
        }
    }
}
