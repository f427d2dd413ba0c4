/*
 * Shows the hover popup for one answer: its help image, optional hover text, answer text, optional
 * price and an info-link row. Initialize stores the pricing context, and the Loaded handler uses
 * it to start a BackgroundWorker for an unselected answer. The worker computes the price
 * difference on a pool thread, using the UI thread's culture, and stores it in _priceText. The
 * completion handler then writes that text through SetPriceText. The cloned quote is created on
 * the first customer-pricing run, announced through QuoteCloned and reused by later runs.
 * Unloading only requests cancellation.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
using System;
using System.ComponentModel;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using Strings = WeltaRia.DECGraphic.DecGraphicResources.Strings;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for AnswerImageHover.xaml
    /// </summary>
    // Displays either the image only, or the image with hover text, depending on the config setting.
    public partial class AnswerImageHover : UserControl
    {
        /// <summary>
        /// Static, so it is shared by every instance: only one AnswerImageHover at a time can run
        /// InitializeComponent.
        /// </summary>
        private static object ViewImageAsToolTipLock = new Object();
        private AnswerPredictionParameters _answerPredictionParams;
        private BackgroundWorker _pricingPrediction;
        /// <summary>
        /// Price text handed from the worker to the completion handler. It starts as the
        /// calculating message and is replaced only when customer pricing differences are computed.
        /// </summary>
        private String _priceText;
        /// <summary>
        /// Reused across predictions once set, either here or by DoWork, so the quote is cloned at
        /// most once per control.
        /// </summary>
        private clsQuotation _answerPredictionClonedQuote;
        private CombinedProductSelectionAndDECConfiguration _configInfo;
        private NumericDisplayParameters _numericDisplayParameters;
        private BaseAnswerControlWPF _currentAnswer;
        private System.Collections.Generic.List<QuestionSectionInformation> _questionSections;

        public event QuoteClonedEventHandler QuoteCloned;

        public AnswerImageHover()
        {
            lock (ViewImageAsToolTipLock)
            {
                this.InitializeComponent();
            }
        }

        /// <summary>
        /// Must be called before the control loads, because AnswerImageHover_Loaded reads the
        /// stored answer and prediction parameters to decide whether to start pricing.
        /// </summary>
        public void Initialize(BitmapImage image, String text, String answer, String price, bool noHelpImage, AnswerPredictionParameters answerPredictionParams, ZALDETIA.CommonLibrary.Quotation.clsQuotation clonedQuote, CombinedProductSelectionAndDECConfiguration configInfo, NumericDisplayParameters numericDisplayParameters, BaseAnswerControlWPF currentAnswer, System.Collections.Generic.List<QuestionSectionInformation> questionSections, bool infoLinkAdded, ImageSource infoLinkIcon)
        {
            _questionSections = questionSections;
            _currentAnswer = currentAnswer;
            _numericDisplayParameters = numericDisplayParameters;
            _configInfo = configInfo;
            _answerPredictionClonedQuote = clonedQuote;
            _answerPredictionParams = answerPredictionParams;

            imgDisplayImage.Source = image;

            if (!String.IsNullOrEmpty(text))
            {
                txtHoverText.Text = text;
                txtHoverText.Visibility = Visibility.Visible;
            }
            else
            {
                txtHoverText.Text = String.Empty;
                txtHoverText.Visibility = Visibility.Collapsed;
            }

            txtAnswerText.Text = answer;

            // An empty price leaves the price block as it was rather than collapsing it;
            // SetPriceText is the method that collapses it.
            if (!String.IsNullOrEmpty(price))
            {
                txtPriceText.Text = price;
                txtPriceText.Visibility = Visibility.Visible;
            }

            // The image source is still assigned above; this only hides it.
            if (noHelpImage)
            {
                imgDisplayImage.Visibility = Visibility.Collapsed;
            }

            if (infoLinkAdded)
            {
                //We don't want to set the image source if we don't have an image because it will
                //log a WPF error and confuse support
                stackPanelInfoLinkHelp.Visibility = Visibility.Visible;
                imageInfoLink.Source = infoLinkIcon;
            }
        }

        /// <summary>
        /// Each part is looked up by its element type plus a style key, so the answer and price
        /// text blocks can be styled apart from the hover text.
        /// </summary>
        public void SetStyles(ResourceDictionary styles)
        {
            this.Style = UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.UserControl, "AnswerImageHover", styles);
            this.imgDisplayImage.Style = UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.Image, "AnswerImageHover", styles);
            this.txtHoverText.Style = UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.TextBlock, "AnswerImageHover", styles);
            //DEC 22077797 - Also going to move styles of price and answer to catch instances where Style="AnswerImageHover" still exist
            this.txtAnswerText.Style = UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.TextBlock, "AnswerImageHoverAnswer", styles);
            this.txtPriceText.Style = UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.TextBlock, "AnswerImageHoverPrice", styles);
            this.imageInfoLink.Style = UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.Image, "AnswerImageHoverInfoLinkHelp", styles);
            this.textBlockInfoLinkHelpMessage.Style = UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.TextBlock, "AnswerImageHoverInfoLinkHelp", styles);
        }

        /// <summary>
        /// An empty or null text collapses the price block, so no blank row is left in the layout.
        /// </summary>
        public void SetPriceText(String text)
        {
            if (!String.IsNullOrEmpty(text))
            {
                txtPriceText.Text = text;
                txtPriceText.Visibility = Visibility.Visible;
            }
            else
            {
                txtPriceText.Text = String.Empty;
                txtPriceText.Visibility = Visibility.Collapsed;
            }
        }

        private void AnswerImageHover_Loaded(object sender, RoutedEventArgs e)
        {
            //SPIDER 22159778 - Possibly a timing issue. the Tip question screen is loaded after the UserControl, therefore the price is calculated in the background here.
            if (_currentAnswer != null && !_currentAnswer.Selected && _answerPredictionParams != null && _answerPredictionParams.DataAccess != null)
            {
                // The worker is created once per control and reused on later Loaded events, so its
                // handlers are attached only once.
                if (_pricingPrediction == null)
                {
                    _pricingPrediction = new BackgroundWorker();
                    _pricingPrediction.WorkerSupportsCancellation = true;
                    _pricingPrediction.DoWork += new DoWorkEventHandler(PricingPrediction_DoWork);
                    _pricingPrediction.RunWorkerCompleted += new RunWorkerCompletedEventHandler(PricingPrediction_RunWorkerCompleted);
                }

                // RunWorkerAsync throws if the worker is still running, so a reload during a
                // calculation keeps the current run instead of starting another.
                if (!_pricingPrediction.IsBusy)
                {
                    this.SetPriceText(DecGraphicResources.Strings.AnswerHoverPricePredictionCalculating);
                    _priceText = DecGraphicResources.Strings.AnswerHoverPricePredictionCalculating;

                    // Captures the UI thread's cultures so the worker thread can format and
                    // calculate prices the same way.
                    ThreadCultureParameters tcp = new ThreadCultureParameters
                    {
                        ThreadCulture = Thread.CurrentThread.CurrentCulture,
                        ThreadUICulture = Thread.CurrentThread.CurrentUICulture,
                    };

                    _pricingPrediction.RunWorkerAsync(new Object[] { _answerPredictionParams, tcp });
                }
            }
        }

        /// <summary>
        /// Runs back on the UI thread. If DoWork computed nothing, _priceText still holds the
        /// calculating message and that text is set again.
        /// </summary>
        private void PricingPrediction_RunWorkerCompleted(Object sender, RunWorkerCompletedEventArgs e)
        {
            if (!e.Cancelled && !_pricingPrediction.IsBusy && !String.IsNullOrEmpty(_priceText))
            {
                this.SetPriceText(_priceText);
            }
        }

        private void PricingPrediction_DoWork(Object sender, DoWorkEventArgs e)
        {
            // The cast from sender gives this the worker that raised the event, whose cancellation
            // flag is checked before and after the work.
            BackgroundWorker w = (BackgroundWorker)sender;

            if (w == null || !w.CancellationPending)
            {
                Object[] args = (Object[])e.Argument;
                AnswerPredictionParameters predictionParameters = (AnswerPredictionParameters)args[0];
                ThreadCultureParameters tcp = (ThreadCultureParameters)args[1];

                // Writes the resolved section into the shared parameters object, so later runs see
                // it too.
                QuestionInformationForReselection reselection = new QuestionInformationForReselection(predictionParameters.Question, _questionSections);
                predictionParameters.QuestionSection = reselection.QuestionSection;

                //SPIDER 22240067:Pricing Prediction: Price not recalculated for price Override where base config price is part of base configuration.
                //Need to ensure that we set culture for this background thread as we are executing C# code (PriceCalculation) instead of embedded scripts
                ConfigurationSessionHelper.SetWorkerThreadCultureInfo(tcp);

                // Passed by reference to the pricing call; its value is not read afterwards here.
                bool buildMessages = false;

                //JIRA 1012912: Pricing Prediction: Appending Quote keeps on growing everytime you hover over an answer. This leads to performance issues.
                //Clone quote first time as it can be expensive to clone
                if (predictionParameters.DoCustomerPricingDifferences)
                {
                    // This runs on the worker thread, so QuoteCloned handlers are also raised off
                    // the UI thread.
                    if (_answerPredictionClonedQuote == null)
                    {
                        if (_configInfo.Quote == null)
                        {
                            _answerPredictionClonedQuote = new clsQuotation();
                        }
                        else
                        {
                            _answerPredictionClonedQuote = _configInfo.Quote.SmartClone(false, false);
                        }

                        if (QuoteCloned != null)
                        {
                            QuoteCloned(this, new QuoteClonedEventArgs(_answerPredictionClonedQuote));
                        }
                    }

                    // The converter and window group are built fresh for each run from the stored
                    // snapshot and data access.
                    Convertor tempConv = new Convertor(_configInfo.NoClientStockUnits, _configInfo.ConfiguratorAppObject, true);
                    AWindowGroup winGroup = Convertor.CreateWindowGroupClone(predictionParameters.WindowGroupSnapShot, predictionParameters.DataAccess, false);
                    AnswerPricing newAnswerPricing;

                    CustomerPricingBusinessLogic.GetAdditionalPriceForAnswer(w, _currentAnswer.AnswerTag, winGroup, true, predictionParameters.DataAccess, tempConv, predictionParameters.CurrentAnswerPricing, _answerPredictionClonedQuote, predictionParameters.QuestionSection, predictionParameters.Question, predictionParameters.TipToTipDimensions, _numericDisplayParameters,
                        null, null, winGroup.ParadigmPlusAppConfig, _configInfo.CenterpointApplicationObject, _configInfo.ProgrammingPoints, _configInfo.ConfiguratorAppObject, _configInfo.User, ref buildMessages, out newAnswerPricing);

                    //SPIDER 22282281 : Obfuscation - Pricing Differences are always shown.
                    //set the priceText to the final priced value
                    LegendIcons legendIcons = LegendIcons.None;
                    AnswerPriceDifferenceType answerPriceDifferenceType = AnswerPriceDifferenceType.NoChange;
                    // Only the formatted difference text is kept; the legend icon and difference
                    // type outputs are discarded.
                    _priceText = ConfigurationHelper.GetPricingDifference(newAnswerPricing, _configInfo.ConfiguratorAppConfig, out legendIcons, out answerPriceDifferenceType);
                }
            }
            
            // Setting Cancel makes RunWorkerCompleted see Cancelled, so the price text is left
            // unchanged after an unload.
            if (w != null && w.CancellationPending)
                e.Cancel = true;
        }

        private void UserControl_Unloaded(object sender, RoutedEventArgs e)
        {
            //SPIDER 22159778 Cancel the price calculation without waiting for it to finish
            if (_pricingPrediction != null && _pricingPrediction.IsBusy)
            {
                // CancelAsync only sets CancellationPending; DoWork checks that flag before
                // starting and after pricing finishes.
                _pricingPrediction.CancelAsync();
            }
        }
    }
}
