/*
 * Builds what one quote tile on the touch quoting screen shows, and provides the WPF button that
 * displays it. TouchQuoteQuoteTileViewModel reads a quotation and derives its name, number,
 * rounded prices, item count, pricing state, savings flags and submit, discount, rename and remove
 * permissions, then raises PropertyChanged for each value so bindings update. Nothing recomputes
 * on its own, so callers must call RefreshFromQuote again after the quote changes.
 * MultiplierConverter multiplies two bound numbers. The button exposes a set of Style and image
 * dependency properties, fills them from a resource dictionary in SetStyles, and nests an
 * event-args type that pairs a tile action with its view model.
 */
using System;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Media.Animation;
using System.Windows.Media;
using System.Windows.Controls.Primitives;
using ZALDETIA.GeneralUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using System.Windows.Data;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// Wraps one quotation together with its relationship, application object and programming
    /// points. Every derived property has a private or internal setter and is computed only by
    /// RefreshFromQuote, which the constructor calls once.
    /// </summary>
    internal class TouchQuoteQuoteTileViewModel : System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// Replacing the quote does not refresh any derived value; call RefreshFromQuote afterwards
        /// or the tile keeps showing the old quote.
        /// </summary>
        internal clsQuotation Quote { get; set; }

        internal QuoteRelationShip Relationship { get; private set; }
        internal clsApplicationObject AppObject { get; private set; }
        internal AProgrammingPoints ProgrammingPoints { get; private set; }
        /// <summary>
        /// Overrides the whole pricing display in RefreshFromQuote, so a change here takes effect
        /// only on the next refresh.
        /// </summary>
        internal bool IsStarterQuote { get; set; }

        /// <summary>
        /// All assignments must come before RefreshFromQuote because it reads Quote, AppObject and
        /// IsStarterQuote. The last two parameters share names with properties, which is why
        /// "this." is needed for them.
        /// </summary>
        public TouchQuoteQuoteTileViewModel(clsQuotation quote, QuoteRelationShip relationship, clsApplicationObject appObj, AProgrammingPoints ProgrammingPoints,
            bool IsStarterQuote)
        {
            Quote = quote;
            Relationship = relationship;
            AppObject = appObj;
            this.ProgrammingPoints = ProgrammingPoints;
            this.IsStarterQuote = IsStarterQuote;  

            // At construction nothing has subscribed to PropertyChanged yet, so the notifications
            // are skipped and a binding reads the initial values when it attaches.
            RefreshFromQuote();
        }

        /// <summary>
        /// Recomputes everything in a fixed order: texts, then prices, item count and pricing
        /// state, then the starter and incomplete overrides, then the submit workflow, and notifies
        /// last. IsQuotePricingIncomplete must reach its final value before IsQuotePricingComplete
        /// is derived from it.
        /// </summary>
        public void RefreshFromQuote()
        {          
            QuoteName = Quote.QuotationName;

            // Both null and empty numbers count as unassigned and get the placeholder text.
            if (string.IsNullOrEmpty(Quote.QuoteNumber)) 
            {
                // quote doesn't have a number yet
                QuoteNumber = "None Assigned"; 
            }
            else
            {                
                QuoteNumber = Quote.QuoteNumber; 
            }

            // Uses the configured singular name. For example, a configured value of "Quote" gives
            // "Quote Number: ".
            QuoteNumberLabel = string.Format("{0} Number: ", AppObject.AppConfig.SystemNameRetailQuoteSingularCaps); 

            // decimal.Round(x, 2) uses banker's rounding, so a discount of 12.345 becomes 12.34.
            CustomerDiscount = decimal.Round(Quote.QuoteDiscountTotal.TotalCustomerDiscount, 2);
            DiscountedCustomerPrice = decimal.Round((decimal)Quote.TotalCustomerPrice, 2);
            // The undiscounted price is rebuilt from the two already rounded values. For example,
            // a discount of 12.34 plus a discounted total of 100.00 gives 112.34, so the three
            // figures always add up on the tile.
            UndiscountedCustomerPrice = CustomerDiscount + DiscountedCustomerPrice;

            // "C2" formats with the current culture's currency symbol and two decimals, for
            // example 112.34 becomes "$112.34" under en-US.
            CustomerDiscountCurrency = CustomerDiscount.ToString("C2");
            DiscountedCustomerPriceCurrency = DiscountedCustomerPrice.ToString("C2");
            UndiscountedCustomerPriceCurrency = UndiscountedCustomerPrice.ToString("C2");

            TotalItems = GetItemCount();
            // The business rule sets the first value. The hidden-price check below can only force
            // it to true and never clears it.
            IsQuotePricingIncomplete = BusinessLogic.DeterminePricingIncomplete(Quote);

            if (AppObject.HideCustomerPrice(Quote.ClientID, true))            
                IsQuotePricingIncomplete = true;
            

            // Precedence: a starter tile wins over incomplete pricing, which wins over real
            // prices. A starter tile also forces pricing incomplete, so IsQuotePricingComplete
            // ends up false.
            if (IsStarterQuote)
            {
                IsQuotePricingIncomplete = true;
                CustomerDiscountCurrency = string.Empty;
                // On a starter tile the discounted-price slot carries the prompt text instead of
                // an amount.
                DiscountedCustomerPriceCurrency = Strings.TQ4WinTapHereToStartYourFirstQuote;
                UndiscountedCustomerPriceCurrency = string.Empty;
                // Both savings flags are false, so neither the savings nor the no-savings state is
                // signalled.
                HasSavings = false;
                NoSavings = false;
            }
            else if (IsQuotePricingIncomplete)
            {
                // Only the display strings are replaced with the configured placeholder. The
                // numeric price properties keep the values computed above.
                CustomerDiscountCurrency = AppObject.AppConfig.TbdPriceString;
                DiscountedCustomerPriceCurrency = AppObject.AppConfig.TbdPriceString;
                UndiscountedCustomerPriceCurrency = AppObject.AppConfig.TbdPriceString;
                HasSavings = false;
                NoSavings = false;
            }
            else
            {
                // Only a strictly positive discount counts as savings. A negative discount gives
                // NoSavings true, while HasCustomerDiscount, which tests for nonzero, would still
                // be true.
                HasSavings = CustomerDiscount > 0;
                NoSavings = !HasSavings;
            }
            // Derived after every override so that the two pricing flags are always opposites.
            IsQuotePricingComplete = !IsQuotePricingIncomplete;

            // submit workflow
            Submitted = Quote.ConsiderSubmittedForTouchQuote();

            // Passed as the conflict flag to QuoteCanBeOrderedProactive. The two lock out-values
            // are required by the call but are not read here.
            bool allowProactiveConflict = false;
            // Short-circuit evaluation means the helpers run only for unsubmitted quotes, and the
            // order check runs only when the submit workflow is shown.
            AllowSubmit = !Submitted &&
                SubmitOrderHelper.ShowSubmitOrderWorkflow(AppObject) &&
                SubmitOrderHelper.QuoteCanBeOrderedProactive(AppObject, Quote, allowProactiveConflict, true,
                    OpenedLockStatus.AccessByCaller, out bool allowQuoteLock, out bool allowQuoteItemLock);

            // Discounts need three things: the configuration switch, the user's security right,
            // and a quote that is not yet submitted.
            AllowQuoteDiscounts = AppObject.AppConfig.AllowQuoteDiscounts && AppObject.User.ValidateSecurity("AllowQuoteDiscounts") && !Submitted;
            // Rename and remove are blocked only by submission. Their internal setters let other
            // code change them, but the next refresh overwrites those changes.
            AllowQuoteRename = !Submitted;
            AllowQuoteRemove = !Submitted;

            // There are three outcomes. A quote that can be submitted shows the submit label, an
            // unsubmitted quote that cannot be ordered shows "not submitted", and a submitted
            // quote shows "submitted".
            SubmitButtonText = AllowSubmit 
                ? Strings.TQ4WinOSSubmitOrder 
                : (!Submitted ? Strings.TQ4WinOSNotSubmitted : Strings.TQ4WinOSSubmitted);

            // alert the view of updated values
            if (PropertyChanged != null)
            {
                // Raised only after all values are consistent. The list includes the computed
                // HasCustomerDiscount and IsStarterQuote, but not Relationship, AppObject or
                // ProgrammingPoints.
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("IsQuotePricingComplete"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("IsQuotePricingIncomplete"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("QuoteName"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("QuoteNumber"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("QuoteNumberLabel"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("HasCustomerDiscount"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("CustomerDiscount"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("CustomerDiscountCurrency"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("DiscountedCustomerPrice"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("DiscountedCustomerPriceCurrency"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("UndiscountedCustomerPrice"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("UndiscountedCustomerPriceCurrency"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("TotalItems"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("HasSavings"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("NoSavings"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("AllowSubmit"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("Submitted"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("SubmitButtonText"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("AllowQuoteDiscounts"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("AllowQuoteRename"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("AllowQuoteRemove"));
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("IsStarterQuote"));
            }
        }

        /// <summary>
        /// Sums quantities, not lines, walking nested line item masters recursively. For example,
        /// masters with quantities 3 and 2 plus a fully cancelled one with quantity 4 give 5. If
        /// Quantity is fractional, the cast drops the fraction.
        /// </summary>
        private int GetItemCount()
        {
            // items and quantity
            int itemCount = 0;

            foreach (clsLineItemMaster lim in Quote.LineItemMasters.EnumerateRecursively())
            {
                // cancelled / deleted items are not part of the item count
                if (lim.AllLinesCanceledOrDeleted() == false)
                {
                    itemCount += (int)lim.Quantity;
                }
            }
            return itemCount;
        }

        /// <summary>
        /// Get the pricing complete flag
        /// </summary>
        public bool IsQuotePricingComplete { get; private set; }

        /// <summary>
        /// Get the pricing incomplete flag
        /// </summary>
        public bool IsQuotePricingIncomplete { get; private set; }
        
        /// <summary>
        /// Undiscounted customer price (not formatted)
        /// </summary>
        public decimal UndiscountedCustomerPrice { get; private set; }

        /// <summary>
        /// Undiscounted customer price (formatted as currency)
        /// </summary>
        public string UndiscountedCustomerPriceCurrency { get; private set; }

        /// <summary>
        /// Discounted customer price (not formatted)
        /// </summary>
        public decimal DiscountedCustomerPrice { get; private set; }
        
        /// <summary>
        /// Discounted customer price (formatted as currency)
        /// </summary>
        public string DiscountedCustomerPriceCurrency { get; private set; }
        
        /// <summary>
        /// Customer savings (not formatted)
        /// </summary>
        public decimal CustomerDiscount { get; private set; }
        
        /// <summary>
        /// Customer savings (formatted as currency)
        /// </summary>
        public string CustomerDiscountCurrency { get; private set; }

        /// <summary>
        /// Quote Number
        /// </summary>
        public string QuoteNumber { get; private set; }

        /// <summary>
        /// 'Quote Number' label
        /// </summary>
        public string QuoteNumberLabel { get; private set; }
        
        /// <summary>
        /// Total items and quantity of items in the quote
        /// </summary>
        public int TotalItems { get; private set; }
        
        /// <summary>
        /// Quote name
        /// </summary>
        public string QuoteName { get; private set; }
        
        /// <summary>
        /// Flag stating whether the quote has a customer discount
        /// </summary>
        public bool HasCustomerDiscount
        {
            // Computed on each read, and true for any nonzero discount, including a negative one,
            // unlike HasSavings.
            get { return CustomerDiscount != 0; }
        }

        /// <summary>
        /// Security to apply customer savings (%, $, or both)
        /// </summary>
        public bool AllowQuoteDiscounts { get; private set; }

        /// <summary>
        /// Security to rename a quote
        /// </summary>
        public bool AllowQuoteRename { get; internal set; }

        /// <summary>
        /// Security to remove a quote
        /// </summary>
        public bool AllowQuoteRemove { get; internal set; }

        /// <summary>
        /// Customer price discount
        /// </summary>
        public bool HasSavings { get; private set; }
        
        /// <summary>
        /// Customer price discount
        /// </summary>
        public bool NoSavings { get; private set; }
        
        /// <summary>
        /// Submit workflow - show submit button
        /// </summary>
        public bool AllowSubmit { get; private set; }
        
        /// <summary>
        /// Submit workflow - quote submitted flag
        /// </summary>
        public bool Submitted { get; private set; }
        
        /// <summary>
        /// Submit workflow - submit button text
        /// </summary>
        public string SubmitButtonText { get; private set; }
        
        /// <summary>
        /// Raised only from RefreshFromQuote, once per listed property on each refresh.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
    }

    /// <summary>
    /// Multi-binding converter that returns the product of the first two bound values as a double.
    /// </summary>
    internal class MultiplierConverter : System.Windows.Data.IMultiValueConverter
    {
        /// <summary>
        /// For example, 200 and 0.75 give 150.0. Any values after the second are ignored, and fewer
        /// than two values throw IndexOutOfRangeException.
        /// </summary>
        public object Convert(Object[] values, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            object result;
            object doubleObj1 = values[0];
            object doubleObj2 = values[1];
            //make sure both values are set
            if (doubleObj1 != DependencyProperty.UnsetValue && doubleObj2 != DependencyProperty.UnsetValue)
            {
                result = System.Convert.ToDouble(doubleObj1) * System.Convert.ToDouble(doubleObj2);
            }
            else
            {
                result = DependencyProperty.UnsetValue;
            }
            return result;
        }

        /// <summary>
        /// One-way only. A two-way binding through this converter throws when the target changes.
        /// </summary>
        public object[] ConvertBack(object value, System.Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new System.NotSupportedException();
        }
    }

    /// <summary>
    /// Button for one quote tile. Its extra appearance settings are dependency properties so they
    /// can be bound or styled like the button's own properties.
    /// </summary>
    internal class TouchQuoteQuoteTileButton : Button
    {
        /// <summary>
        /// Each instance builds its own cart icon, recolored to black, from a pack resource.
        /// </summary>
        public TouchQuoteQuoteTileButton()
        {
            this.ShoppingCartImageSource = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon("pack://application:,,,/CenterpointForm;Component/TouchQuoteForWindowsOS/resources/TouchQuoteShoppingCart.png", Colors.Black);
        }

        #region Dependency properties
        
        /// <summary>
        /// Registered without metadata, so each Style property defaults to null until SetStyles or
        /// a binding supplies one. These static fields are not readonly.
        /// </summary>
        public static DependencyProperty BorderStyleProperty = DependencyProperty.Register("BorderStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty HeaderBorderStyleProperty = DependencyProperty.Register("HeaderBorderStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty HeaderTextStyleProperty = DependencyProperty.Register("HeaderTextStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty BodyBorderStyleProperty = DependencyProperty.Register("BodyBorderStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty BodyTextPrimaryStyleProperty = DependencyProperty.Register("BodyTextPrimaryStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty SubmitButtonStyleProperty = DependencyProperty.Register("SubmitButtonStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty MenuButtonStyleProperty = DependencyProperty.Register("MenuButtonStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty RegularPriceLabelStyleProperty = DependencyProperty.Register("RegularPriceLabelStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty RegularPriceValueWithSavingsStyleProperty = DependencyProperty.Register("RegularPriceValueWithSavingsStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty RegularPriceValueNoSavingsStyleProperty = DependencyProperty.Register("RegularPriceValueNoSavingsStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty SavingsLabelStyleProperty = DependencyProperty.Register("SavingsLabelStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty SavingsValueStyleProperty = DependencyProperty.Register("SavingsValueStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty ShoppingCartImageStyleProperty = DependencyProperty.Register("ShoppingCartImageStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty ShoppingCartImageSourceProperty = DependencyProperty.Register("ShoppingCartImageSource", typeof(ImageSource), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty NumberOfItemsBorderStyleProperty = DependencyProperty.Register("NumberOfItemsBorderStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty NumberOfItemsTextStyleProperty = DependencyProperty.Register("NumberOfItemsTextStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        /// <summary>
        /// With no metadata, this double defaults to 0.0 until it is set.
        /// </summary>
        public static DependencyProperty HeightToWidthRatioProperty = DependencyProperty.Register("HeightToWidthRatio", typeof(double), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty QuoteNumberLabelStyleProperty = DependencyProperty.Register("QuoteNumberLabelStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));
        public static DependencyProperty QuoteNumberValueStyleProperty = DependencyProperty.Register("QuoteNumberValueStyle", typeof(Style), typeof(TouchQuoteQuoteTileButton));

        public Style QuoteNumberLabelStyle
        {
            get { return (Style)GetValue(QuoteNumberLabelStyleProperty); }
            set { SetValue(QuoteNumberLabelStyleProperty, value); }
        }

        public Style QuoteNumberValueStyle
        {
            get { return (Style)GetValue(QuoteNumberValueStyleProperty); }
            set { SetValue(QuoteNumberValueStyleProperty, value); }
        }
        
        public Style BorderStyle
        {
            get { return (Style)GetValue(BorderStyleProperty); }
            set { SetValue(BorderStyleProperty, value); }
        }

        public Style HeaderBorderStyle
        {
            get { return (Style)GetValue(HeaderBorderStyleProperty); }
            set { SetValue(HeaderBorderStyleProperty, value); }
        }

        public Style HeaderTextStyle
        {
            get { return (Style)GetValue(HeaderTextStyleProperty); }
            set { SetValue(HeaderTextStyleProperty, value); }
        }

        public Style BodyBorderStyle
        {
            get { return (Style)GetValue(BodyBorderStyleProperty); }
            set { SetValue(BodyBorderStyleProperty, value); }
        }

        public Style BodyTextPrimaryStyle
        {
            get { return (Style)GetValue(BodyTextPrimaryStyleProperty); }
            set { SetValue(BodyTextPrimaryStyleProperty, value); }
        }

        public Style SubmitButtonStyle
        {
            get { return (Style)GetValue(SubmitButtonStyleProperty); }
            set { SetValue(SubmitButtonStyleProperty, value); }
        }

        public Style MenuButtonStyle
        {
            get { return (Style)GetValue(MenuButtonStyleProperty); }
            set { SetValue(MenuButtonStyleProperty, value); }
        }

        public Style RegularPriceLabelStyle
        {
            get { return (Style)GetValue(RegularPriceLabelStyleProperty); }
            set { SetValue(RegularPriceLabelStyleProperty, value); }
        }

        public Style RegularPriceValueWithSavingsStyle
        {
            get { return (Style)GetValue(RegularPriceValueWithSavingsStyleProperty); }
            set { SetValue(RegularPriceValueWithSavingsStyleProperty, value); }
        }

        public Style RegularPriceValueNoSavingsStyle
        {
            get { return (Style)GetValue(RegularPriceValueNoSavingsStyleProperty); }
            set { SetValue(RegularPriceValueNoSavingsStyleProperty, value); }
        }

        public Style SavingsLabelStyle
        {
            get { return (Style)GetValue(SavingsLabelStyleProperty); }
            set { SetValue(SavingsLabelStyleProperty, value); }
        }

        public Style SavingsValueStyle
        {
            get { return (Style)GetValue(SavingsValueStyleProperty); }
            set { SetValue(SavingsValueStyleProperty, value); }
        }

        public Style ShoppingCartImageStyle
        {
            get { return (Style)GetValue(ShoppingCartImageStyleProperty); }
            set { SetValue(ShoppingCartImageStyleProperty, value); }
        }
        
        public ImageSource ShoppingCartImageSource
        {
            get { return (ImageSource)GetValue(ShoppingCartImageSourceProperty); }
            set { SetValue(ShoppingCartImageSourceProperty, value); }
        }
        
        public Style NumberOfItemsBorderStyle
        {
            get { return (Style)GetValue(NumberOfItemsBorderStyleProperty); }
            set { SetValue(NumberOfItemsBorderStyleProperty, value); }
        }

        public Style NumberOfItemsTextStyle
        {
            get { return (Style)GetValue(NumberOfItemsTextStyleProperty); }
            set { SetValue(NumberOfItemsTextStyleProperty, value); }
        }

        /// <summary>
        /// CLR wrapper for the dependency property; a value set here is stored in the dependency
        /// property system, not in a field.
        /// </summary>
        public double HeightToWidthRatio
        {
            get { return (double)GetValue(HeightToWidthRatioProperty); }
            set { SetValue(HeightToWidthRatioProperty, value); }
        }
        #endregion

        /// <summary>
        /// Looks up each style by element kind and key in the given dictionary. Assigning Style
        /// replaces the button's own style, and each later call replaces all the other styles as
        /// well.
        /// </summary>
        internal void SetStyles(ResourceDictionary Styles)
        {
            Style = UIHelper.GetStyle(StyleTarget.Button, "QuoteTile", Styles);
            BorderStyle = UIHelper.GetStyle(StyleTarget.Border, "QuoteTile", Styles);

            // The header's Border and Label styles share one key and are told apart only by
            // StyleTarget.
            HeaderBorderStyle = UIHelper.GetStyle(StyleTarget.Border, "QuoteTileHeader", Styles);
            HeaderTextStyle = UIHelper.GetStyle(StyleTarget.Label, "QuoteTileHeader", Styles);

            BodyBorderStyle = UIHelper.GetStyle(StyleTarget.Border, "QuoteTileBody", Styles);
            BodyTextPrimaryStyle = UIHelper.GetStyle(StyleTarget.Label, "QuoteTilePrimaryBody", Styles);

            RegularPriceLabelStyle = UIHelper.GetStyle(StyleTarget.Label, "RegularPriceLabel", Styles);
            RegularPriceValueWithSavingsStyle = UIHelper.GetStyle(StyleTarget.Label, "RegularPriceValueWithSavings", Styles);
            RegularPriceValueNoSavingsStyle = UIHelper.GetStyle(StyleTarget.Label, "RegularPriceValueNoSavings", Styles);
            SavingsLabelStyle = UIHelper.GetStyle(StyleTarget.Label, "SavingsLabel", Styles);
            SavingsValueStyle = UIHelper.GetStyle(StyleTarget.Label, "SavingsValue", Styles);

            MenuButtonStyle = UIHelper.GetStyle(StyleTarget.Button, "QuoteTileHeaderMenu", Styles);
            SubmitButtonStyle = UIHelper.GetStyle(StyleTarget.Button, "QuoteTileFooterSubmit", Styles);

            ShoppingCartImageStyle = UIHelper.GetStyle(StyleTarget.Image, "QuoteTileShoppingCart", Styles);

            // As with the header, the item-count Border and Label styles use the same key with
            // different targets.
            NumberOfItemsBorderStyle = UIHelper.GetStyle(StyleTarget.Border, "QuoteTileNumberOfItems", Styles);
            NumberOfItemsTextStyle = UIHelper.GetStyle(StyleTarget.Label, "QuoteTileNumberOfItems", Styles);

            // The quote-number styles are set last. The order does not matter because every
            // assignment is independent.
            QuoteNumberLabelStyle = UIHelper.GetStyle(StyleTarget.Label, "QuoteNumberLabel", Styles);
            QuoteNumberValueStyle = UIHelper.GetStyle(StyleTarget.Label, "QuoteNumberValue", Styles);
        }
        /// <summary>
        /// Event args for tile events
        /// </summary>
        public class QuoteTileEventArgs : EventArgs
        {
            /// <summary>
            /// Which tile action was requested. The setter is private, so the value is fixed at
            /// construction.
            /// </summary>
            public QuoteTileQuoteActions Action { get; private set; }
            public TouchQuoteQuoteTileViewModel ViewModel { get; private set; }
            /// <summary>
            /// Pairs the action with the tile's view model so a handler can reach the quote through
            /// ViewModel.Quote.
            /// </summary>
            public QuoteTileEventArgs(QuoteTileQuoteActions action, TouchQuoteQuoteTileViewModel ViewModel)
            {
                this.Action = action;
                this.ViewModel = ViewModel;
            }
        }

    }

}
