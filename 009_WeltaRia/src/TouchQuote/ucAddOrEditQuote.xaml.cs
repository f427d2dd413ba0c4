using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;
using WeltaRia.CenterpointQuoteControls;
using ZALDETIA.GeneralUI;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using System.Threading;

namespace WeltaRia.TouchQuote
{
    [TouchQuoteModalUserControl(KeepAboveTouchKeyboard = true)]
    partial class ucAddOrEditQuote : UserControl, IModalUserControl
    {
        /// <summary>
        /// The 'accepted' value to report back, once FormIsFinished has been set to true.
        /// </summary>
        public bool FormAccepted;
        /// <summary>
        /// A flag that indicates whether the form has been closed, so that the user can't close it twice.
        /// </summary>
        public bool FormIsFinished;
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        private ZALDETIA.CommonLibrary.Quotation.QuoteRelationShip m_oChildQuoteForProject;
        /// <summary>
        /// A reset event container that is used to signal when this control is "finished".
        /// </summary>
        public ManualResetEvent ResetEvent { get; private set; }

        private bool HasBeenLoaded = false;

        /// <summary>
        /// Required by the <see cref="IModalUserControl"/> interface.
        /// This property isn't relevant for an "Edit Quote" dialog, since it always sizes itself automatically.
        /// </summary>
        public double? ExpandToHeightWidthRatio
        {
            get { return null; }
        }

        /// <summary>
        /// Inialize a new <see cref="ucAddOrEditQuote"/> user control object, and copy in the style information from the passed-in dictionary.
        /// </summary>
        /// <param name="Styles">Contains style templates that will be used to style this user control.</param>
        internal ucAddOrEditQuote(ResourceDictionary Styles, clsQuotation Quote, QuoteRelationShip ChildQuoteForProject, EditQuoteContext Context)
        {
            this.InitializeComponent();
            // The event starts unsignalled and only Finish sets it. Nothing resets it, so each
            // instance serves one dialog session.
            this.ResetEvent = new ManualResetEvent(false);

            // "Style" is a dependency property of the base UserControl class, and
            // setting it will link the user control to a control style template that
            // already exists in our main WPF Window that is hosting this user control.
            this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "EditQuote", Styles);

            string lHeaderString = string.Empty;
            // StarterQuote uses the same header as NewQuote. Any other Context value leaves the
            // header empty.
            switch (Context)
            {
                case EditQuoteContext.NewQuote:
                case EditQuoteContext.StarterQuote:
                    lHeaderString = WeltaRia.CenterpointResources.Strings.TQ4WinEditQuoteHeaderForNew;
                    break;
                case EditQuoteContext.EditQuote:
                    lHeaderString = WeltaRia.CenterpointResources.Strings.TQ4WinEditQuoteHeaderForEdit;
                    break;
                case EditQuoteContext.CopyQuote:
                    lHeaderString = WeltaRia.CenterpointResources.Strings.TQ4WinEditQuoteHeaderForCopy;
                    break;
            }
            this.tbHeader.Text = lHeaderString;
            this.tbHeader.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "EditQuoteHeader", Styles);
            this.rectHeader.Style = UIHelper.GetStyle(StyleTarget.Rectangle, "EditQuoteHeader", Styles);
            this.brdAddOrEditQuote.Style = UIHelper.GetStyle(StyleTarget.Border, "EditQuote", Styles);

            this.txtQuoteName.Style = UIHelper.GetStyle(StyleTarget.Field, "EditQuoteField", Styles);
            this.btnAccept.Style = UIHelper.GetStyle(StyleTarget.EZGlyphButton, "Checkmark", Styles);
            this.btnCancel.Style = UIHelper.GetStyle(StyleTarget.EZGlyphButton, "XCancel", Styles);

            this.m_oQuote = Quote;
            this.m_oChildQuoteForProject = ChildQuoteForProject;
            // The current name is selected so that typing replaces it instead of appending to it.
            this.txtQuoteName.Text = Quote.QuotationName;
            this.txtQuoteName.SelectAll();
        }

        //Method is for the event that occurs when the btnAccept is clicked
        private void btnAccept_Click(object sender, RoutedEventArgs e)
        {
            // Once Finish has run, by either button or an outside click, later clicks do nothing,
            // so the name is never written after the caller has been signalled.
            if (this.FormIsFinished)
                return;

            string NewQuoteName = this.txtQuoteName.Text;
            // The new name goes to the project relationship, the quote, and every relationship in
            // ParentQuotes, so all of them show the same name. Empty text is not rejected and is
            // stored as is.
            m_oChildQuoteForProject.ChildQuoteName = NewQuoteName;
            m_oQuote.QuotationName = NewQuoteName;
            foreach (ZALDETIA.CommonLibrary.Quotation.QuoteRelationShip q in m_oQuote.ParentQuotes)
                q.ChildQuoteName = NewQuoteName;

            // Call the finish method, which signals the calling code and lets it know that the work we're after has been completed.
            this.Finish(true);
        }

        //Method is for the event that occurs when the btnCancel button is clicked
        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            if (this.FormIsFinished)
                return;

            // Call the finish method, which signals the calling code and lets it know that the work we're after has been completed.
            this.Finish(false);
        }

        /// <summary>
        /// Signal that the user has completed their task.
        /// </summary>
        /// <param name="FormAccepted">Send back a value indicating whether the user completed the form VS. cancelling.</param>
        private void Finish(bool FormAccepted)
        {
            // Both flags are set before ResetEvent.Set, so a caller woken by the event already
            // sees the final FormAccepted value.
            this.FormIsFinished = true;
            this.FormAccepted = FormAccepted;
            UIHelper.HideTouchKeyboard();
            ResetEvent.Set();
        }

        //Method is for the event that occurs when the useR Control is loaded
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // We only want to call "Keyboard.Focus" at this point is it's the first time we're loading,
            // as this will also fire if the user control loses it's parent window, and gets placed on
            // a different window.  If that happens, we don't want to pop the keyboard up again.
            if (!this.HasBeenLoaded)
            {
                // The flag is set before the focus call, so a second Loaded event does nothing
                // here. After it is set, an outside click is treated as a cancel.
                this.HasBeenLoaded = true;
                Keyboard.Focus(this.txtQuoteName);
            }
        }

        private void txtQuoteName_GotFocus(object sender, RoutedEventArgs e)
        {
            UIHelper.DisplayTouchKeyboard(UIHelper.TouchKeyboardLayout.AlphaNumeric);
        }

        public void HandleClickOutsideBounds()
        {
            // We can't detect clicks outside the bounds of the "addoredit quote"
            // control otherwise, or clicks on the category carousel would cancel
            // the control.  So, assume a click outside of bounds is the user trying
            // to cancel, only once the form has loaded.
            if (this.HasBeenLoaded && !this.FormIsFinished)
            {
                this.Finish(false);
            }

        }
    }
}
