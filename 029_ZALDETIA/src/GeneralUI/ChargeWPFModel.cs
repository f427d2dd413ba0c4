/*
 * Wraps one charge as a WPF list row: display strings for the name, category, type and the dealer
 * and customer pricing sit behind setters that raise PropertyChanged only when a value really
 * changes, so bound views refresh without extra events. Selection is kept apart as the IsChecked
 * dependency property, and the source InstallationCharge or Charge objects ride along for callers
 * to use. ChargeBindingHelper adds visual-tree utilities that find typed descendants or the
 * ScrollViewer inside a ListView. It also has an IsDifferent check that callers can use to tell
 * whether an edited installation charge differs from its loaded copy.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Media;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Wpf model for binding
    /// </summary>
    public class ChargeBindingModel : DependencyObject, INotifyPropertyChanged
    {
        #region Member Variables

        /// <summary>
        /// Nothing in this class reads or updates these source objects, so edits made through the
        /// string properties do not flow back into them by themselves.
        /// </summary>
        public InstallationCharge OriginalInstallationCharge { get; set; }
        public Charge OriginalCharge { get; set; }

        /// <summary>
        /// Registered with null metadata, so the value defaults to false and has no change
        /// callback; the GetValue cast to bool in IsChecked relies on that non-null default.
        /// </summary>
        public static readonly DependencyProperty IsCheckedProperty =
            DependencyProperty.Register("IsChecked", typeof(bool),
            typeof(ChargeBindingModel), null);

        /// <summary>
        /// Has an internal setter and raises no PropertyChanged, so a binding only shows the value
        /// set before it reads the property.
        /// </summary>
        public Brush Background { get; internal set; }

        /// <summary>
        /// Backing fields for the notifying properties; percents and quantities are held as text
        /// and are not parsed or checked here.
        /// </summary>
        private string m_sChargeName;
        private string m_sCategory;
        private string m_sChargeType;
        private string m_sDealerType;
        private string m_sDealerPricePercent;
        private string m_sDealerQuantity;
        private string m_sCustomerType;
        private string m_sCustomerPricePercent;
        private string m_sCustomerQuantity;
        #endregion

        #region Properties

        /// <summary>
        /// Charge Id (only in use for quotation charge)
        /// </summary>
        public int ChargeID { get; set; }

        /// <summary>
        /// Charge name
        /// </summary>
        public string ChargeName
        {
            // Trims long names for display: over 30 characters gives the first 27 plus "...", so a
            // 35-character name becomes 27 + 3 = 30 characters, while a 30-character name is
            // returned whole. A null or empty field gives an empty string rather than null.
            get
            {
                string name = string.Empty;
                if (!string.IsNullOrEmpty(m_sChargeName))
                {
                    if (m_sChargeName.Length > 30)
                    {
                        name = m_sChargeName.Substring(0, 27) + "...";
                    }
                    else
                    {
                        name = m_sChargeName;
                    }
                }

                return name;
            }
            set
            {
                // Assigning the same value again raises no event, which avoids needless refreshes
                // of bound views.
                if (m_sChargeName != value)
                {
                    m_sChargeName = value;
                    OnPropertyChanged("ChargeName");
                    // ChargeFullName has no setter of its own and reads the same field, so its
                    // change has to be announced here.
                    OnPropertyChanged("ChargeFullName");
                }
            }
        }

        /// <summary>
        /// Returns the raw field untrimmed, which can be null, unlike ChargeName.
        /// </summary>
        public string ChargeFullName
        {
            get
            {
                return m_sChargeName;
            }
        }

        /// <summary>
        /// Category
        /// </summary>
        public string Category
        {
            get
            {
                return m_sCategory;
            }
            set
            {
                if (m_sCategory != value)
                {
                    m_sCategory = value;
                    OnPropertyChanged("Category");
                }
            }
        }

        /// <summary>
        /// Plain auto-property with no change notification, unlike Category, so bindings are not
        /// told when it changes.
        /// </summary>
        public int CategoryID { get; set; }

        /// <summary>
        /// Charge type
        /// </summary>
        public string ChargeType
        {
            get
            {
                return m_sChargeType;
            }
            set
            {
                if (m_sChargeType != value)
                {
                    m_sChargeType = value;
                    OnPropertyChanged("ChargeType");
                }
            }
        }

        /// <summary>
        /// Dealer type
        /// </summary>
        public string DealerType
        {
            get
            {
                return m_sDealerType;
            }
            set
            {
                if (m_sDealerType != value)
                {
                    m_sDealerType = value;
                    OnPropertyChanged("DealerType");
                }
            }
        }

        /// <summary>
        /// Dealer price percent
        /// </summary>
        public string DealerPricePercent
        {
            get
            {
                return m_sDealerPricePercent;
            }
            set
            {
                if (m_sDealerPricePercent != value)
                {
                    m_sDealerPricePercent = value;
                    OnPropertyChanged("DealerPricePercent");
                }
            }
        }

        public string CustomerType
        {
            get
            {
                return m_sCustomerType;
            }
            set
            {
                if (m_sCustomerType != value)
                {
                    m_sCustomerType = value;
                    OnPropertyChanged("CustomerType");
                }
            }
        }

        public string CustomerPricePercent
        {
            get
            {
                return m_sCustomerPricePercent;
            }
            set
            {
                if (m_sCustomerPricePercent != value)
                {
                    m_sCustomerPricePercent = value;
                    OnPropertyChanged("CustomerPricePercent");
                }
            }
        }

        public string CustomerQuantity
        {
            get
            {
                return m_sCustomerQuantity;
            }
            set
            {
                if (m_sCustomerQuantity != value)
                {
                    m_sCustomerQuantity = value;
                    OnPropertyChanged("CustomerQuantity");
                }
            }
        }

        /// <summary>
        /// Declared after the customer members but follows the same compare-then-notify rule as the
        /// other string properties.
        /// </summary>
        public string DealerQuantity
        {
            get
            {
                return m_sDealerQuantity;
            }
            set
            {
                if (m_sDealerQuantity != value)
                {
                    m_sDealerQuantity = value;
                    OnPropertyChanged("DealerQuantity");
                }
            }
        }

        /// <summary>
        /// The wrapper goes through GetValue and SetValue, so changes reach bindings through the
        /// dependency property system, not through the PropertyChanged event below.
        /// </summary>
        public bool IsChecked
        {
            get { return (bool)GetValue(IsCheckedProperty); }
            set { SetValue(IsCheckedProperty, value); }
        }
        #endregion

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// The null check skips raising the event when no handler is attached, which would
        /// otherwise throw a NullReferenceException.
        /// </summary>
        void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// common helper for both list and charges
    /// </summary>
    public static class ChargeBindingHelper
    {
        /// <summary>
        /// Helper method to get child objects of listview
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static List<T> GetChildObjects<T>(DependencyObject obj) where T : FrameworkElement
        {
            // Walks the visual tree depth first, adding each matching element before any of its
            // own matches, so the list comes out in tree order; an element with no children gives
            // an empty list.
            DependencyObject child = null;
            List<T> childList = new List<T>();

            // The bound "count - 1" with "<=" is the same as "< count"; with zero children the
            // loop does not run.
            for (int i = 0; i <= System.Windows.Media.VisualTreeHelper.GetChildrenCount(obj) - 1; i++)
            {
                child = System.Windows.Media.VisualTreeHelper.GetChild(obj, i);
                if (child is T)
                {
                    childList.Add((T)child);
                }
                // Recursion goes into every child, matching or not, so matches nested inside other
                // matches are included too.
                childList.AddRange(GetChildObjects<T>(child));
            }
            return childList;
        }

        /// <summary>
        /// helper method to get scroll viewer associated with listview
        /// </summary>
        public static System.Windows.Controls.ScrollViewer GetScrollViewerForListView(System.Windows.Controls.ListView listView)
        {
            // the scrollviewer doesn't exist as a visual child of the ListView
            // until an ApplyTemplate() call has been made, so we'll explicitly do that if necessary.
            bool isTemplateAppliedAlready = System.Windows.Media.VisualTreeHelper.GetChildrenCount(listView) != 0;
            // A ListView that has not yet been shown may still have zero visual children.
            if (!isTemplateAppliedAlready)
            {
                listView.ApplyTemplate();
                isTemplateAppliedAlready = System.Windows.Media.VisualTreeHelper.GetChildrenCount(listView) != 0;
            }

            System.Windows.Controls.ScrollViewer scroll_viewer = null;
            if (isTemplateAppliedAlready)
            {
                // Assumes the template's first visual child is a Decorator, such as a Border,
                // whose Child is the ScrollViewer; any other template shape leaves the result
                // null.
                System.Windows.Controls.Decorator outer_border = VisualTreeHelper.GetChild(
                    listView, 0) as System.Windows.Controls.Decorator;

                if (outer_border != null)
                {
                    scroll_viewer = outer_border.Child as System.Windows.Controls.ScrollViewer;
                }
            }
            // Null when the template could not be applied or its structure differs from the one
            // expected above.
            return scroll_viewer;
        }

        /// <summary>
        /// Compare installation charges
        /// </summary>
        /// <param name="original"></param>
        /// <param name="updated"></param>
        /// <returns></returns>
        public static bool IsDifferent(InstallationCharge original, InstallationCharge updated)
        {
            // Defaults to "not different", so a null on either side also returns false.
            bool isDifferent = false;

            if (original != null && updated != null)
            {
                // Only the fields listed here count, with dealer and customer settings checked in
                // parallel. ChargeName uses string inequality, which is case-sensitive, so
                // "Install" and "install" count as different.
                if (original.CategoryID != updated.CategoryID
                    || original.ChargeName != updated.ChargeName
                    || original.CustomerApplyMarkupsDiscounts != updated.CustomerApplyMarkupsDiscounts
                    || original.CustomerChargeQuantity != updated.CustomerChargeQuantity
                    || original.CustomerChargeType != updated.CustomerChargeType
                    || original.CustomerLaborPercent != updated.CustomerLaborPercent
                    || original.CustomerLaborPrice != updated.CustomerLaborPrice
                    || original.CustomerLaborType != updated.CustomerLaborType
                    || original.CustomerLaborUsesChargeQty != updated.CustomerLaborUsesChargeQty
                    || original.CustomerMaterialPercent != updated.CustomerMaterialPercent
                    || original.CustomerMaterialPrice != updated.CustomerMaterialPrice
                    || original.CustomerMaterialType != updated.CustomerMaterialType
                    || original.CustomerMaterialUsesChargeQty != updated.CustomerMaterialUsesChargeQty
                    || original.CustomerQuantityType != updated.CustomerQuantityType
                    || original.CustomerTaxSelection != updated.CustomerTaxSelection
                    || original.DealerApplyMarkupsDiscounts != updated.DealerApplyMarkupsDiscounts
                    || original.DealerChargeQuantity != updated.DealerChargeQuantity
                    || original.DealerChargeType != updated.DealerChargeType
                    || original.DealerLaborPercent != updated.DealerLaborPercent
                    || original.DealerLaborPrice != updated.DealerLaborPrice
                    || original.DealerLaborType != updated.DealerLaborType
                    || original.DealerLaborUsesChargeQty != updated.DealerLaborUsesChargeQty
                    || original.DealerMaterialPercent != updated.DealerMaterialPercent
                    || original.DealerMaterialPrice != updated.DealerMaterialPrice
                    || original.DealerMaterialType != updated.DealerMaterialType
                    || original.DealerMaterialUsesChargeQty != updated.DealerMaterialUsesChargeQty
                    || original.DealerQuantityType != updated.DealerQuantityType
                    || original.DealerTaxSelection != updated.DealerTaxSelection)
                {
                    isDifferent = true;
                }
            }

            return isDifferent;
        }
    }
}
