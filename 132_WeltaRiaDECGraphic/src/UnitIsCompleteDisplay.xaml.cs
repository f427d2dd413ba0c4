/*
 * Shows the screen for a completed unit and passes every user action on it to a host. The
 * constructor fills labels and button captions from localized strings. The owner then calls
 * SetStyles to apply looks from a resource dictionary, and SetVisibility to choose which finish,
 * mull and return actions, quantity field and comment field appear. Every click on a button image
 * or its label, and every change or key in the quantity and comment boxes, goes to the
 * IUnitIsCompleteDisplayHost given at construction, so the control keeps no unit data of its own.
 * ClearStyles removes all styles again, and SetDisplayImage swaps only the top graphic.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;
using WeltaRia.DECGraphic.DecGraphicResources;
using ZALDETIA.CommonLibrary;
namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for UnitIsCompleteDisplay.xaml
    /// </summary>
    public partial class UnitIsCompleteDisplay : UserControl
    {
        /// <summary>
        /// Receives every user action in this control. It is set once in the constructor and used
        /// without a null check by each event handler, so it must not be null.
        /// </summary>
        private IUnitIsCompleteDisplayHost Host;
        /// <summary>
        /// True only while SetVisibility writes the comment value into txtComment. This lets
        /// txtComment_TextChanged tell a programmatic fill from user typing.
        /// </summary>
        private bool m_bSettingText = false;
        internal UnitIsCompleteDisplay(IUnitIsCompleteDisplayHost Host)
        {
            // Must run first because it creates the named elements that the following lines write
            // into.
            InitializeComponent();
            this.Host = Host;
            tbUnitIsCompleteMessage.Text = Strings.TheUnitIsCompleteContinueModifiyingOrClickBelow;
            tbQuantityUnitIsComplete.Text = Strings.QuantityLabel;
            // This default title lasts only until SetVisibility, which always replaces it with
            // CommentTitle.
            tbComment.Text = Strings.CommentRoom;
            tbUnitIsCompleteFinishAndCopy.Content = Strings.FinishAndCopy;
            tbUnitIsCompleteFinishAndNew.Content = Strings.FinishAndNew;
            tbUnitIsCompleteFinishAndNext.Content = Strings.FinishAndNextUnitCompleteLabel;
            tbUnitIsCompleteFinish.Content = Strings.FinishAndExit;
            tbUnitIsCompleteMullUnit.Content = Strings.MullUnit;
            tbUnitIsCompleteReturnToMainConfigurator.Content = Strings.ReturnToMainConfigurator;
        }

        /// <summary>
        /// Applies one rule throughout: when showMullAssessmentUnit is true, the four finish
        /// buttons and the mull unit button are hidden whatever their own flags say, and the
        /// assessment buttons and message are shown instead. For example, ShowFinish true with
        /// showMullAssessmentUnit true leaves Finish collapsed.
        /// </summary>
        public void SetVisibility(bool ShowQuantity, bool ShowFinishAndCopy, bool ShowFinishAndNew, bool ShowFinishAndNext, bool ShowFinish, bool ShowMullUnit, bool ShowReturnToMainConfigurator, bool showMullAssessmentUnit, string CommentTitle, bool ShowComment,
            int CommentRoomFieldLength, string CommentValue)
        {
            // The quantity label and its text box always share one visibility.
            Visibility v = ShowQuantity ? Visibility.Visible : Visibility.Collapsed;
            tbQuantityUnitIsComplete.Visibility = v;
            txtQuantityUnitIsComplete.Visibility = v;
            v = ShowComment ? Visibility.Visible : Visibility.Collapsed;
            tbComment.Visibility = v;
            tbComment.Text = CommentTitle;
            // Adds a colon unless the title already contains one anywhere, so "Room" becomes
            // "Room:" while "Room: A" is left as is.
            if (tbComment.Text.Contains(":") == false)
            {
                tbComment.Text = tbComment.Text + ":";
            }

            txtComment.Visibility = v;
            // Raising the flag around this assignment keeps the comment TextChanged handler from
            // reporting the fill to the host as an edit. Clearing it right after lets later typing
            // be reported again.
            m_bSettingText = true;
            txtComment.Text = CommentValue;
            m_bSettingText = false;
            // A length of zero or less leaves the existing MaxLength untouched, so a limit from an
            // earlier call stays in force rather than being reset.
            if (CommentRoomFieldLength > 0)
            {
                txtComment.MaxLength = CommentRoomFieldLength;
            }

            // Each finish button is shown only when requested and not in assessment mode. Its
            // image and its label always get the same value.
            v = ShowFinishAndCopy && !showMullAssessmentUnit ? Visibility.Visible : Visibility.Collapsed;
            imgUnitIsCompleteFinishAndCopy.Visibility = v;
            tbUnitIsCompleteFinishAndCopy.Visibility = v;
            v = ShowFinishAndNew && !showMullAssessmentUnit ? Visibility.Visible : Visibility.Collapsed;
            imgUnitIsCompleteFinishAndNew.Visibility = v;
            tbUnitIsCompleteFinishAndNew.Visibility = v;
            v = ShowFinishAndNext && !showMullAssessmentUnit ? Visibility.Visible : Visibility.Collapsed;
            imgUnitIsCompleteFinishAndNext.Visibility = v;
            tbUnitIsCompleteFinishAndNext.Visibility = v;
            v = ShowFinish && !showMullAssessmentUnit ? Visibility.Visible : Visibility.Collapsed;
            imgUnitIsCompleteFinish.Visibility = v;
            tbUnitIsCompleteFinish.Visibility = v;

            // Assessment mode shows the mull-assessment and remove buttons plus their message.
            v = showMullAssessmentUnit ? Visibility.Visible : Visibility.Collapsed;
            imgMullAssessmentUnit.Visibility = v;
            tbMullAssessmentUnit.Visibility = v;
            imgRemoveMullAssessmentUnit.Visibility = v;
            tbRemoveMullAssessmentUnit.Visibility = v;
            tbUnitHasMullAssessmentMessage.Visibility = v;
            // Exactly one of the two messages is visible: the normal complete message shows only
            // when the assessment message is collapsed.
            tbUnitIsCompleteMessage.Visibility = v == Visibility.Visible ? Visibility.Collapsed : Visibility.Visible;

            // Routed through SetMullVisibility so the same assessment rule applies when the host
            // later toggles this button on its own.
            SetMullVisibility(ShowMullUnit, showMullAssessmentUnit);

            v = ShowReturnToMainConfigurator ? Visibility.Visible : Visibility.Collapsed;
            imgUnitIsCompleteReturnToMainConfigurator.Visibility = v;
            tbUnitIsCompleteReturnToMainConfigurator.Visibility = v;
        }

        /// <summary>
        /// Lets the host change only the mull unit button without a full SetVisibility call.
        /// Passing mullAssessment true hides it even when bVisible is true.
        /// </summary>
        public void SetMullVisibility(bool bVisible, bool mullAssessment)
        {
            Visibility v = bVisible && !mullAssessment ? Visibility.Visible : Visibility.Collapsed;
            imgUnitIsCompleteMullUnit.Visibility = v;
            tbUnitIsCompleteMullUnit.Visibility = v;
        }

        /// <summary>
        /// Looks up each element's style by target kind and key in the given dictionary through
        /// UIHelper.GetStyle. A button's image and label use the same key with different targets.
        /// Call it again after ClearStyles to restore the looks.
        /// </summary>
        public void SetStyles(ResourceDictionary Styles)
        {
            this.imgUnitIsComplete.Style = UIHelper.GetStyle(StyleTarget.Image, "UnitIsCompleteGraphic", Styles);
            this.imgUnitIsCompleteFinish.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButton, "UnitIsCompleteFinish", Styles);
            this.imgUnitIsCompleteFinishAndCopy.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButton, "UnitIsCompleteFinishAndCopy", Styles);
            this.imgUnitIsCompleteFinishAndNew.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButton, "UnitIsCompleteFinishAndNew", Styles);
            this.imgUnitIsCompleteFinishAndNext.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButton, "UnitIsCompleteFinishAndNext", Styles);
            this.imgUnitIsCompleteMullUnit.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButton, "UnitIsCompleteMullUnit", Styles);
            this.imgUnitIsCompleteReturnToMainConfigurator.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButton, "UnitIsCompleteReturnToMainConfigurator", Styles);
            this.imgMullAssessmentUnit.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButton, "MullAssessmentUnit", Styles);
            this.imgRemoveMullAssessmentUnit.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButton, "RemoveMullAssessmentUnit", Styles);
            this.tbQuantityUnitIsComplete.Style = UIHelper.GetStyle(StyleTarget.Label, "QuantityUnitIsComplete", Styles);
            this.tbUnitIsCompleteMessage.Style = UIHelper.GetStyle(StyleTarget.Label, "UnitIsCompleteMessage", Styles);
            this.tbUnitHasMullAssessmentMessage.Style = UIHelper.GetStyle(StyleTarget.Label, "UnitHasMullAssessmentMessage", Styles);
            this.tbUnitIsCompleteFinishAndCopy.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButtonLabel, "UnitIsCompleteFinishAndCopy", Styles);
            this.tbUnitIsCompleteFinishAndNew.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButtonLabel, "UnitIsCompleteFinishAndNew", Styles);
            this.tbUnitIsCompleteFinishAndNext.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButtonLabel, "UnitIsCompleteFinishAndNext", Styles);
            this.tbUnitIsCompleteFinish.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButtonLabel, "UnitIsCompleteFinish", Styles);
            this.tbUnitIsCompleteMullUnit.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButtonLabel, "UnitIsCompleteMullUnit", Styles);
            this.tbUnitIsCompleteReturnToMainConfigurator.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButtonLabel, "UnitIsCompleteReturnToMainConfigurator", Styles);
            this.tbMullAssessmentUnit.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButtonLabel, "MullAssessmentUnit", Styles);
            this.tbRemoveMullAssessmentUnit.Style = UIHelper.GetStyle(StyleTarget.ImageBasedButtonLabel, "RemoveMullAssessmentUnit", Styles);
            this.txtQuantityUnitIsComplete.Style = UIHelper.GetStyle(StyleTarget.TextBox, "QuantityUnitIsComplete", Styles);
            this.tbComment.Style = UIHelper.GetStyle(StyleTarget.Label, "CommentUnitIsComplete", Styles);
            this.txtComment.Style = UIHelper.GetStyle(StyleTarget.TextBox, "CommentUnitIsComplete", Styles);
        }
         
        // changes the image used at the top of the unit complete display.
        public void SetDisplayImage(ResourceDictionary Styles, bool forMulling)
        {
            // With forMulling false this applies the same key SetStyles uses, which reverts an
            // earlier assessment graphic.
            if(!forMulling)
            {
                this.imgUnitIsComplete.Style = UIHelper.GetStyle(StyleTarget.Image, "UnitIsCompleteGraphic", Styles);
            }
            else
            {
                this.imgUnitIsComplete.Style = UIHelper.GetStyle(StyleTarget.Image, "AssessmentMullGraphic", Styles);
            }
        }

        /// <summary>
        /// Sets Style to null on every element SetStyles touches. Each element then falls back to
        /// its default or implicit style until SetStyles runs again.
        /// </summary>
        public void ClearStyles()
        {
            this.imgUnitIsComplete.Style = null;
            this.imgUnitIsCompleteFinish.Style = null;
            this.imgUnitIsCompleteFinishAndCopy.Style = null;
            this.imgUnitIsCompleteFinishAndNew.Style = null;
            this.imgUnitIsCompleteFinishAndNext.Style = null;
            this.imgUnitIsCompleteMullUnit.Style = null;
            this.imgUnitIsCompleteReturnToMainConfigurator.Style = null;
            this.tbUnitHasMullAssessmentMessage.Style = null;
            this.imgMullAssessmentUnit.Style = null;
            this.tbMullAssessmentUnit.Style = null;
            this.imgRemoveMullAssessmentUnit.Style = null;
            this.tbRemoveMullAssessmentUnit.Style = null;
            this.tbQuantityUnitIsComplete.Style = null;
            this.tbUnitIsCompleteMessage.Style = null;
            this.tbUnitIsCompleteFinishAndCopy.Style = null;
            this.tbUnitIsCompleteFinishAndNew.Style = null;
            this.tbUnitIsCompleteFinishAndNext.Style = null;
            this.tbUnitIsCompleteFinish.Style = null;
            this.tbUnitIsCompleteMullUnit.Style = null;
            this.tbUnitIsCompleteReturnToMainConfigurator.Style = null;
            this.txtQuantityUnitIsComplete.Style = null;
            this.tbComment.Style = null;
            this.txtComment.Style = null;

        }

        /// <summary>
        /// Nothing here suppresses the quantity TextChanged handler, unlike the guarded comment
        /// fill, so this update can reach the host as a text change too.
        /// </summary>
        public void SetQuantityText(string Quantity)
        {
            txtQuantityUnitIsComplete.Text = Quantity;
        }

        /// <summary>
        /// The quantity box events pass the TextBox itself, leaving reading, parsing and checking
        /// of the value to the host.
        /// </summary>
        private void txtQuantityUnitIsComplete_TextChanged(object sender, TextChangedEventArgs e)
        {
            Host.OnUnitIsCompleteQuantityTextChanged(txtQuantityUnitIsComplete);
        }

        private void txtQuantityUnitIsComplete_GotFocus(object sender, RoutedEventArgs e)
        {
            Host.OnUnitIsCompleteQuantityGotFocus(txtQuantityUnitIsComplete);
        }

        private void txtQuantityUnitIsComplete_PreviewKeyUp(object sender, KeyEventArgs e)
        {
            // Passes the key event arguments along, so the host can read the key or mark the event
            // handled.
            Host.OnUnitIsCompleteQuantityPreviewKeyUp(txtQuantityUnitIsComplete, e);
        }

        /// <summary>
        /// Each action is wired twice, on the button image and on its label, and both routes send
        /// the same PostSubconfiguratorAction. A change to one handler should be mirrored in its
        /// twin.
        /// </summary>
        private void imgUnitIsCompleteFinishAndCopy_ImageClicked(object sender, RoutedEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.FinishAndCopy);
        }

        private void tbUnitIsCompleteFinishAndCopy_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.FinishAndCopy);
        }

        private void imgUnitIsCompleteFinishAndNew_ImageClicked(object sender, RoutedEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.FinishAndNew);
        }

        private void tbUnitIsCompleteFinishAndNew_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.FinishAndNew);
        }

        private void imgUnitIsCompleteFinishAndNext_ImageClicked(object sender, RoutedEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.FinishAndNext);
        }

        private void tbUnitIsCompleteFinishAndNext_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.FinishAndNext);
        }

        private void imgUnitIsCompleteFinish_ImageClicked(object sender, RoutedEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.Finish);
        }

        private void tbUnitIsCompleteFinish_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.Finish);
        }

        private void imgUnitIsCompleteMullUnit_ImageClicked(object sender, RoutedEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.MullUnit);
        }

        private void tbUnitIsCompleteMullUnit_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.MullUnit);
        }

        /// <summary>
        /// Both the image and the label of the mull-assessment button lead to the same
        /// MullAssessmentUnit action.
        /// </summary>
        private void imgMullAssessmentUnit_ImageClicked(object sender, RoutedEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.MullAssessmentUnit);
        }

        private void imgRemoveMullAssessmentUnit_ImageClicked(object sender, RoutedEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.RemoveMullAssessmentUnit);
        }

        private void tbMullAssessmentUnit_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.MullAssessmentUnit);
        }

        /// <summary>
        /// This overload takes MouseButtonEventArgs rather than RoutedEventArgs. The event's
        /// delegate type decides which one binds, and both send the same action.
        /// </summary>
        private void imgMullAssessmentUnit_ImageClicked(object sender, MouseButtonEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.MullAssessmentUnit);
        }

        private void imgUnitIsCompleteReturnToMainConfigurator_ImageClicked(object sender, RoutedEventArgs e)
        {
            // Returning to the main configurator uses its own host call instead of a
            // PostSubconfiguratorAction value.
            Host.OnUnitIsCompleteReturnToMainConfigurator();
        }

        private void tbRemoveMullAssessmentUnit_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Host.OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction.RemoveMullAssessmentUnit);
        }

        private void tbUnitIsCompleteReturnToMainConfigurator_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Host.OnUnitIsCompleteReturnToMainConfigurator();
        }

        private void txtComment_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Skips the host while SetVisibility is filling the box, so only real edits reach
            // OnUnitIsCompleteCommentTextChanged.
            if (m_bSettingText == false)
            {
                Host.OnUnitIsCompleteCommentTextChanged(txtComment);
            }
        }
    }
}
