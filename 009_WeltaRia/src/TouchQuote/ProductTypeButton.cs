/*
 * Builds a button for one product, showing its icon and display name with a count of the line
 * items assigned to it. The constructor decodes the product's icon bytes, falls back to a packaged
 * image when there are none or decoding fails, and looks up the button, image and text styles by
 * name. Lines are kept in a private list; adding, removing or clearing them refreshes the shown
 * text, while replacing one keeps the count and leaves the text as it is.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using System.IO;
using System.Windows.Media;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections.Generic;

namespace WeltaRia.TouchQuote
{
    class ProductTypeButton : Button
    {
        public static DependencyProperty IsFirstProperty = DependencyProperty.Register("IsFirst", typeof(bool), typeof(ProductTypeButton));
        public static DependencyProperty ProductTextProperty = DependencyProperty.Register("ProductText", typeof(string), typeof(ProductTypeButton));
        public static DependencyProperty ImageStyleProperty = DependencyProperty.Register("ImageStyle", typeof(Style), typeof(ProductTypeButton));
        public static DependencyProperty TextStyleProperty = DependencyProperty.Register("TextStyle", typeof(Style), typeof(ProductTypeButton));
        public static DependencyProperty ImageSourceProperty = DependencyProperty.Register("ImageSource", typeof(ImageSource), typeof(ProductTypeButton));
        public static DependencyProperty IsCurrentlySelectedProperty = DependencyProperty.Register("IsCurrentlySelected", typeof(bool), typeof(ProductTypeButton));

		/// <summary>
		/// Holds the product represented by the button.
		/// </summary>
		internal AssessmentTQProduct Product { get; set; }

        /// <summary>
        /// Duplicates are allowed, so adding the same line twice counts it twice.
        /// </summary>
        private List<clsLineItemMaster> Lines { get; set; }
		
		/// <summary>
		/// ProductTypeButton constructor
		/// </summary>
		/// <param name="Product">Product shown by this button.</param>
		/// <param name="Styles">Resources holding the button's styles.</param>
        public ProductTypeButton(AssessmentTQProduct Product, ResourceDictionary Styles)
        {
            Lines = new List<clsLineItemMaster>();
            this.Product = Product;
            ProductText = Product.WSDisplayName;
            BitmapImage icon = null;
            if (Product.Icon != null)
            {
                // Any exception while decoding is swallowed, leaving icon null so the fallback
                // below is used.
                try
                {
                    MemoryStream ms = new MemoryStream(Product.Icon);
                    ms.Position = 0;
                    BitmapImage loaded = new BitmapImage();
                    loaded.BeginInit();
                    loaded.StreamSource = ms;
                    loaded.EndInit();
                    // Freezing makes the bitmap read-only, so it can be shared and used from other
                    // threads.
                    loaded.Freeze();
                    icon = loaded;
                }
                catch { }
            }
            if (icon == null)
            {
                icon = new BitmapImage(new System.Uri("pack://application:,,,/GeneralUI;Component/resources/NeedsAttention.png"));
                icon.Freeze();
            }
            ImageSource = icon;
            Style = UIHelper.GetStyle(StyleTarget.Button, "ChooseProductType", Styles);
            ImageStyle = UIHelper.GetStyle(StyleTarget.Image, "ChooseProductType", Styles);
            TextStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "ChooseProductType", Styles);
            // Buttons start unselected; this class never changes the flag again.
            IsCurrentlySelected = false;
        }

        internal void AddLine(clsLineItemMaster Line)
        {
            Lines.Add(Line);
            UpdateText();
        }

        internal void RemoveLine(clsLineItemMaster Line)
        {
            // Removes the first matching entry; if the line is absent the list is unchanged but
            // the text is still refreshed.
            Lines.Remove(Line);
            UpdateText();
        }

        internal void ReplaceLine(clsLineItemMaster NewLine, clsLineItemMaster OldLine)
        {
            // If OldLine is not in the list, IndexOf returns -1 and the indexer throws
            // ArgumentOutOfRangeException.
            Lines[Lines.IndexOf(OldLine)] = NewLine;
        }

        internal void ClearLines()
        {
            Lines.Clear();
            UpdateText();
        }

        internal int LineCount()
        {
            return Lines.Count;
        }

        internal IEnumerable<clsLineItemMaster> GetLines()
        {
            // Yields from the live list, so adding or removing lines while a caller is still
            // enumerating throws InvalidOperationException.
            foreach(clsLineItemMaster Line in Lines)
            {
                yield return Line;
            }
        }

        /// <summary>
        /// For a product named Doors with three lines the text becomes "Doors (3)"; with no lines
        /// it is just "Doors", matching what the constructor sets.
        /// </summary>
        private void UpdateText()
        {
            string text = Product.WSDisplayName;
            if (Lines.Count > 0)
                text += " (" + Lines.Count.ToString() + ")";
            ProductText = text;
        }

        public bool IsFirst
        {
            get { return (bool)GetValue(IsFirstProperty); }
            set { SetValue(IsFirstProperty, value); }
        }

        public string ProductText
        {
            get { return (string)GetValue(ProductTextProperty); }
            set { SetValue(ProductTextProperty, value); }
        }

        public Style ImageStyle
        {
            get { return (Style)GetValue(ImageStyleProperty); }
            set { SetValue(ImageStyleProperty, value); }
        }

        public Style TextStyle
        {
            get { return (Style)GetValue(TextStyleProperty); }
            set { SetValue(TextStyleProperty, value); }
        }

        public ImageSource ImageSource
        {
            get { return (ImageSource)GetValue(ImageSourceProperty); }
            set { SetValue(ImageSourceProperty, value); }
        }

        public bool IsCurrentlySelected
        {
            get { return (bool)GetValue(IsCurrentlySelectedProperty); }
            set { SetValue(IsCurrentlySelectedProperty, value); }
        }

    }
}
