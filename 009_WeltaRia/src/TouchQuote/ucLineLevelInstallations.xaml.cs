using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using WeltaRia.CenterpointQuoteControls;
using System;
using System.Linq;
using System.Threading;
using System.Windows.Controls;
using System.Windows.Media;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// The user control for displaying charges on line level.
    /// </summary>
    [TouchQuoteModalUserControl(HorizontalAlignmentWithinParent = System.Windows.HorizontalAlignment.Stretch,
                                VerticalAlignmentWithinParent = System.Windows.VerticalAlignment.Stretch)]
    partial class ucLineLevelInstallations : UserControl, IModalUserControl
    {
        // This boolean is used to determine if the user has clicked elsewhere on the screen (not in the control)
        // by determining if the layout of the control was updated or not.
        bool m_bLayoutUpdated;
        /// <summary>
        /// The update charges associated with the line level.
        /// </summary>
        public ChargeList Charges { get; private set; }

        /// <summary>
        /// Used to determine if all charges should be removed from the line level or not.
        /// </summary>
        public bool RemoveAllCharges { get; private set; }

        private System.Windows.Window ParentWindow { get; set; }
        private bool SingleLine { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="ucLineLevelInstallations"/> class.
        /// </summary>
        /// <param name="styles">Contains style templates that will be used to style this user control.</param>
        /// <param name="lineItem">The line item with which to associate the charges to.</param>
        /// <param name="ChargeList">The list of charges at the quote level.  This is passed by reference and dirtied.</param>
        /// <param name="quote">The quote with which to associate the line to.</param>
        /// <param name="parentWindow">The parent window.</param>
        /// <param name="IsReadOnly">Read only mode.</param>
        public ucLineLevelInstallations(System.Windows.ResourceDictionary styles, clsLineItem lineItem, ChargeList ChargeList, clsQuotation quote, System.Windows.Window parentWindow, bool IsReadOnly, bool SingleLine, bool HasExistingCharges)
        {
            this.InitializeComponent();
            // parentWindow must implement ITouchQuoteForWindowHost, or this cast throws and the
            // control is never built.
            var appObj = ((ITouchQuoteForWindowHost)parentWindow).AppObject;
            this.ResetEvent = new ManualResetEvent(false);

            this.ParentWindow = parentWindow;
            this.SingleLine = SingleLine;

            this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "InstallationCharges", styles);
            this.btnCancel.Style = UIHelper.GetStyle(StyleTarget.EZGlyphButton, IsReadOnly ? "XClose" : "XCancel", styles);
            this.btnOK.Style = UIHelper.GetStyle(StyleTarget.EZGlyphButton, "Checkmark", styles);
            // In read-only mode OK is hidden and Cancel shows the close glyph, so closing is the
            // only way out.
            this.btnOK.Visibility = IsReadOnly ? System.Windows.Visibility.Collapsed : System.Windows.Visibility.Visible;

            var styleDictionary = InstallationChargeStyleDictionary.GetOrCreate(appObj);

            btnRemoveAll.Style = styleDictionary["BaseButton"];

            this.brdMain.CornerRadius = new System.Windows.CornerRadius(5);
            this.brdMain.BorderThickness = new System.Windows.Thickness(2);
            this.brdMain.BorderBrush = new SolidColorBrush(Colors.Black);
            this.brdMain.Background = new SolidColorBrush(Colors.White);
            // Remove All is offered only when the caller reports existing charges.
            btnRemoveAll.Visibility = HasExistingCharges ? System.Windows.Visibility.Visible : System.Windows.Visibility.Collapsed;

            this.Charges = ChargeList;

            this.installationsControl.Initialize(appObj, this.Charges, lineItem, quote, SingleLine, parentWindow, IsReadOnly, true);
        }

        // OK button handling.  This indicates that we are satisfied and no further work is
        // required. On these multi-tasking screens there are a few different
        // way to say "OK" or "cancel".
        private void btnOK_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (!this.FormIsFinished)
            {
                // FormIsFinished is set first, so a second click, an outside click or a later
                // Remove All does nothing.
                this.FormIsFinished = true;
                this.installationsControl.Finished = true;
                this.IsAccepted = true;
                this.ResetEvent.Set();
            }
        }

        // Cancel button handling.  On these multi-tasking
        // screens there are a few different way to say "OK" or "cancel".
        private void btnCancel_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (!this.FormIsFinished)
            {
                this.FormIsFinished = true;
                this.installationsControl.Finished = true;
                // IsAccepted is set to false here, so callers can use it to tell Cancel
                // from OK.
                this.IsAccepted = false;
                this.ResetEvent.Set();
            }
        }

        /// <summary>
        /// This is async void because it is an event handler. An exception from the awaited prompt
        /// is raised on the dispatcher, not returned to a caller.
        /// </summary>
        private async void btnRemoveAll_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (!this.FormIsFinished)
            {

                clsApplicationObject appObj = ((ITouchQuoteForWindowHost)this.ParentWindow).AppObject;

                // The wording depends on whether one line or several selected lines are affected.
                // The configured installation charge label is lowercased and inserted into the
                // format string.
                string confirmMessage = string.Format(this.SingleLine ? WeltaRia.CenterpointQuoteControlsResources.Strings.AreYouSureYouWantToRemoveAllInstallationChargesFromThisLineItem :
                                                                        WeltaRia.CenterpointQuoteControlsResources.Strings.AreYouSureYouWantToRemoveAllInstallationChargesFromTheSelectedLines,
                                                                         appObj.AppConfig.InstallationChargeLabel.ToLower());
                var result = await ((ITouchQuoteForWindowHost)this.ParentWindow).ShowMessageBoxAsync(confirmMessage, System.Windows.Forms.MessageBoxButtons.OKCancel);
                // Cancelling the prompt leaves the form open and changes nothing.
                if (result == System.Windows.Forms.DialogResult.OK)
                {
                    this.FormIsFinished = true;
                    this.installationsControl.Finished = true;
                    this.IsAccepted = true;
                    // RemoveAllCharges is set together with the other flags, so the caller can
                    // tell Remove All from a plain OK. It stays false on every other path.
                    this.RemoveAllCharges = true;
                    this.ResetEvent.Set();
                }
            }
        }

        /// <summary>
        /// This does not check FormIsFinished, so it can be called at any point, before or after
        /// the form finishes.
        /// </summary>
        public LineLevelInstallationsControl.LineLevelInstallationSelections GetSelections()
        {
            return this.installationsControl.GetSelections();
        }

        /// <summary>
        /// A reset event container that is used to signal when this control is "finished".
        /// </summary>
        public ManualResetEvent ResetEvent { get; private set; }

        /// <summary>
        /// Required by the <see cref="IModalUserControl"/> interface.
        /// This property isn't relevant for an "Line Level Installations" control, since it always sizes itself automatically.
        /// </summary>
        public double? ExpandToHeightWidthRatio
        {
            get { return null; }
        }

        /// <summary>
        /// Indicates whether the control has already been closed.
        /// </summary>
        private bool FormIsFinished { get; set; }

        /// <summary>
        /// Gets a value indicating whether the control "Form" is accepted or cancelled.
        /// </summary>
        public bool IsAccepted { get; private set; }

        /// <summary>
        /// Detects if a user has clicked outside of the bounds of control based off of the layout of the control.
        /// </summary>
        public void HandleClickOutsideBounds()
        {
            // m_bLayoutUpdated is never cleared. After the first layout pass, every outside click
            // goes through the cancel handler.
            if (this.m_bLayoutUpdated)
            {
                // The cancel handler uses neither argument, so nulls are passed.
                this.btnCancel_Click(null, null);
            }
        }

        /// <summary>
        /// if the layout of the control has been updated, that signifies the user has clicked "outside" the bounds of the control
        /// because by default all clicks within this control should call other event handlers.
        /// </summary>
        /// <param name="sender">standard sender</param>
        /// <param name="e">standard e</param>
        private void UserControl_LayoutUpdated(object sender, EventArgs e)
        {
            // There has been a layout change, so update out m_bLayoutUpdated property
            // This is set via the LayoutUpdated occurring - meaning that a shift outside of the bounds of this control occured
            this.m_bLayoutUpdated = true;
        }
    }
}
