/*
 * Code-behind for the grid of parts the user has added: the constructor fills the column headers
 * from localized strings, and once the control has loaded it applies optional header styles found
 * by resource key.
 */
using System.Windows;
using System.Windows.Controls;
using PartSelectorUI.resources;

namespace PartSelectorUI
{
	/// <summary>
	/// Interaction logic for PartsAdded.xaml
	/// </summary>
	public partial class PartsAdded : UserControl
	{
		public PartsAdded()
		{
			InitializeComponent();

			columnPartNumber.Header = Strings.PartNumberAbbr;
			columnDescription.Header = Strings.Description;
			columnCutLength.Header = Strings.CutLength;
			columnPrice.Header = Strings.Price;
			columnQuantity.Header = Strings.QuantityAbbr;
		}

		#region events

		private void UserControl_Loaded(object sender, RoutedEventArgs e)
		{
			// Styles are looked up at Loaded rather than in the constructor so that resources of
			// the hosting window, including dictionaries merged at run time, can be found through
			// the element tree; a missing key leaves that column's default header style.
			object foundResource = TryFindResource("PartsAddedPartsImageHeader");
			if (foundResource != null)
				columnImage.HeaderStyle = (Style)foundResource;

			foundResource = TryFindResource("PartsAddedPartsPartNumberHeader");
			if (foundResource != null)
				columnPartNumber.HeaderStyle = (Style)foundResource;

			foundResource = TryFindResource("PartsAddedPartsDescriptionHeader");
			if (foundResource != null)
				columnDescription.HeaderStyle = (Style)foundResource;

			foundResource = TryFindResource("PartsAddedPartsPriceHeader");
			if (foundResource != null)
				columnPrice.HeaderStyle = (Style)foundResource;

			foundResource = TryFindResource("PartsAddedPartsCutLengthHeader");
			if (foundResource != null)
				columnCutLength.HeaderStyle = (Style)foundResource;

			foundResource = TryFindResource("PartsAddedPartsQuantityHeader");
			if (foundResource != null)
				columnQuantity.HeaderStyle = (Style)foundResource;

			foundResource = TryFindResource("PartsAddedPartsRemovePartHeader");
			if (foundResource != null)
				columnRemove.HeaderStyle = (Style)foundResource;
		}

		#endregion
	}
}
