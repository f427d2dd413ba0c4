/*
 * Lets the user review the promotions available for a quote and switch manually applied ones on or
 * off. On load the window builds an AvailablePromotionModel as its DataContext. The model wraps
 * each available promotion in an AvailablePromotion and flags those already applied to a line
 * item. Accept copies the Applied flag of each non-auto-apply promotion back to the quote's
 * matching CustomerPriceItems and closes the window with DialogResult true.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;
using System.Drawing;
using WeltaRia.CenterpointQuoteControlsResources;
using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia
{
    /// <summary>
    /// Interaction logic for QuotePromotionsWindow.xaml
    /// </summary>
    public partial class QuotePromotionsWindow : WPFWindowWrapper
    {
        private clsQuotation m_quote;
        private clsApplicationObject m_appObject;

        public QuotePromotionsWindow(clsQuotation quote, clsApplicationObject appObject, Icon formIcon)
        {
            InitializeComponent();

            m_quote = quote;
            m_appObject = appObject;

            // The title inserts the configured singular name for retail quotes into the localized
            // format string.
            this.Title = string.Format(Strings.QuotePromotionsTitle, m_appObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.SetIconFromWinFormsIcon(formIcon);
        }


        private void QuotePromotionsWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // If building the model fails, the error is shown in a dialog and the DataContext
            // stays unset.
            try
            {
                var model = new AvailablePromotionModel(m_quote, m_appObject);

                this.DataContext = model;
            }
            catch (Exception ex)
            {
                using (ErrorHandler wh = new ErrorHandler(ex))
                {
                    wh.ShowDialog();
                }
            }
        }

        private void btnAccept_Click(object sender, RoutedEventArgs e)
        {
            // With no DataContext an empty collection is walked, so Accept changes nothing but
            // still returns true.
            foreach (AvailablePromotion availablePromotion in (this.DataContext == null ? new ObservableCollection<AvailablePromotion>() : ((AvailablePromotionModel) this.DataContext).AvailablePromotions))
            {
                // Auto-apply promotions are forced on and disabled by their constructor, so only
                // the other promotions are written back.
                if (availablePromotion.AutoApply == false)
                {
                    foreach (CustomerPriceItem customerPriceItem in m_quote.CustomerPriceItems)
                    {
                        // An empty EndDate string means no end date, so it is turned back into the
                        // MaxValueForSmallDateTime value that the AvailablePromotion constructor
                        // turned into an empty string, and both sides then compare as dates.
                        DateTime endDate = DateTimeExtensions.MaxValueForSmallDateTime(DateTime.Today);
                        if (!string.IsNullOrEmpty(availablePromotion.EndDate))
                            endDate = DateTime.Parse(availablePromotion.EndDate);

                        // A price item matches only on description, start date and end date
                        // together, and every matching item gets the user's choice.
                        if (availablePromotion.Name == customerPriceItem.Description
                            && availablePromotion.StartDate == customerPriceItem.StartDate
                            && endDate == customerPriceItem.EndDate)
                        {
                            customerPriceItem.ManuallyApplied = availablePromotion.Applied;
                        }
                    }
                }
            }
            this.DialogResult = true;
        }
    }

    class AvailablePromotionModel
    {
        public AvailablePromotionModel(clsQuotation quote, clsApplicationObject appObject)
        {
            var allPromotions = appObject.GetAvailablePromotionListForQuote(quote);
            AvailablePromotions = new ObservableCollection<AvailablePromotion>();
            foreach (var promotion in allPromotions)
            {
                var availablePromotion = new AvailablePromotion(promotion);
                // ActiveOnQuote is set when any line item of any line item master carries an
                // applied promotion with the same description, start date and end date; it is
                // never reset, so one match is enough.
                foreach (clsLineItemMaster lineItemMaster in quote.LineItemMasters)
                {
                    foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                    {
                        foreach (AppliedCustomerPromotion appliedpromo in lineItem.AppliedCustomerPromotions)
                        {
                            if (appliedpromo.DefaultDescription == promotion.Description
                                && appliedpromo.StartDate == promotion.StartDate
                                && appliedpromo.EndDate == promotion.EndDate)
                            {
                                availablePromotion.ActiveOnQuote = true;
                            }
                        }                        
                    }
                }

                AvailablePromotions.Add(availablePromotion);
            }
        }
        /// <summary>
        /// Bound collection that btnAccept_Click reads back when the user accepts.
        /// </summary>
        public ObservableCollection<AvailablePromotion> AvailablePromotions { get; set; }
    }

    class AvailablePromotion : System.ComponentModel.INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        private bool m_applied;
        private bool m_activeOnQuote;
        private string m_name;
        private DateTime m_startDate;
        private string m_endDate;
        private bool m_autoApply;
        private bool m_exclusive;
        /// <summary>
        /// Stays true unless the constructor finds an auto-apply promotion.
        /// </summary>
        private bool m_isEnabled = true;

        public AvailablePromotion(CustomerPriceItem priceItem)
        {
            this.Name = priceItem.Description.Replace("/r", " ").Replace("/n", " ");
            this.StartDate = priceItem.StartDate;
            // An end date equal to MaxValueForSmallDateTime for today counts as open-ended and is
            // shown as an empty string; any other date becomes a short date string.
            if (priceItem.EndDate.CompareTo(DateTimeExtensions.MaxValueForSmallDateTime(DateTime.Today)) != 0)
                this.EndDate = (priceItem.EndDate.ToShortDateString());
            else
                this.EndDate = "";
            this.Exclusive = priceItem.Exclusive;
            this.AutoApply = priceItem.AutoApply;
            // Auto-apply promotions are forced on and disabled so the user cannot untick them,
            // while the others start from the item's ManuallyApplied flag.
            if (AutoApply)
            {
                IsEnabled = false;
                Applied = true;
            }
            else
                Applied = priceItem.ManuallyApplied;
        }


        /// <summary>
        /// Raises PropertyChanged for one property name so bound controls refresh, and does nothing
        /// when there are no subscribers.
        /// </summary>
        private void NotifyPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// Each setter stores the value and raises PropertyChanged with its own name, even when the
        /// value has not changed.
        /// </summary>
        public bool Applied
        {
            get{return m_applied;}
            set
            {
                m_applied = value;
                NotifyPropertyChanged("Applied");
            }
        }

        public bool ActiveOnQuote
        {
            get{return m_activeOnQuote;}
            set
            {
                m_activeOnQuote = value;
                NotifyPropertyChanged("ActiveOnQuote");
            }
        }

        public string Name
        {
            get{return m_name;}
            set
            {
                m_name = value;
                NotifyPropertyChanged("Name");
            }
        }

        public DateTime StartDate
        {
            get { return m_startDate; }
            set
            {
                m_startDate = value;
                NotifyPropertyChanged("StartDate");
            }
        }

        public string EndDate
        {
            get { return m_endDate; }
            set
            {
                m_endDate = value;
                NotifyPropertyChanged("EndDate");
            }
        }

        public bool AutoApply
        {
            get { return m_autoApply; }
            set
            {
                m_autoApply = value;
                NotifyPropertyChanged("AutoApply");
            }
        }

        public bool Exclusive
        {
            get { return m_exclusive; }
            set
            {
                m_exclusive = value;
                NotifyPropertyChanged("Exclusive");
            }
        }

        public bool IsEnabled
        {
            get { return m_isEnabled; }
            set
            {
                m_isEnabled = value;
                NotifyPropertyChanged("IsEnabled");
            }
        }
    }
}
