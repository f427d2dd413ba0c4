using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using System.Windows;
using System.Windows.Media.Imaging;
using System.Windows.Documents;


namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// This class is the base for AnswerControlWPFs.
    /// </summary>
    public class BaseAnswerControlWPF : UserControl, ISelectedAnswerWPF
    {
        #region Methods

        /// <summary>
        /// This is a do nothing method - this gets done in the derived class'
        /// implementation of this class.
        /// </summary>
        public virtual void AddInfolinkIcon(BitmapImage image)
        {

        }

        /// <summary>
        /// This allows you to add an icon to our AnswerControlWPF's icon grid. If the icon
        /// grid runs out of room, it doesn't add the icon. This is a do nothing method: derived
        /// classes will have their implementation of this method.
        /// </summary>
        /// <param name="iconType">The type of icon to add.</param>
        /// <param name="source">The BitmapImage for the icon itself.</param>
        public virtual void AddIcon(ImageTypes iconType, BitmapImage source)
        {

        }

        /// <summary>
        /// Callback for doing any additional behaviors right after the AnswerControlWPF has been added to the WrapPanel.
        /// This behavior is applied to all answer controls on-load of the window; this means that any model-based method
        /// calls like UpdateGraphic will yield incorrect values. At this point though, we should have sizing information
        /// for all the answer controls and their respective controls (like images), so we can use this and some callbacks
        /// to do our due diligence in properly resizing them in those situations.
        /// </summary>
        public virtual void AfterAddedToUI(ComputedSizeInformation ComputedSizeInformation)
        {

        }
        #endregion

        #region Properties and Member Variables

        public virtual AnswerTag AnswerTag { get; set; }

        public virtual bool Selected { get; set; }

        public virtual string AnswerTextForAutoComplete { get; set; }

        public virtual string AnswerPriceText { get; set; }

        public virtual List<DCDrawing> CachedPreviewDrawings { get; set; }

        public virtual AnswerPriceDifferenceType PriceDifferenceType { get; set; }

        public virtual QuestionInformation AlternateQuestionSource { get; set; }

        #endregion

        #region Button pass-through methods

        /// <summary>
        /// Checks to see if the mouse is over the info link image and returns true if so, false otherwise. This is a
        /// do-nothing method: derived classes implement this method.
        /// </summary>
        public virtual bool IsMouseOverInfoLinkImage()
        {
            return false;
        }

        /// <summary>
        /// Displays the AnswerControlWPF as pressed. This is a do-nothing method: derived classes implement this
        /// method.
        /// </summary>
        public virtual void DisplayAsPressed()
        {

        }

        /// <summary>
        /// Displays the AnswerControlWPF as unpressed. This is a do-nothing method: derived classes implement this
        /// method.
        /// </summary>
        public virtual void DisplayAsUnpressed()
        {

        }

        /// <summary>
        /// Displays the AnswerControlWPF as focused. This is a do-nothing method: derived classes implement this
        /// method.
        /// </summary>
        public virtual void DisplayAsFocused()
        {

        }

        /// <summary>
        /// Displays the AnswerControlWPF as unfocused. This is a do-nothing method: derived classes implement this
        /// method.
        /// </summary>
        public virtual void DisplayAsUnfocused()
        {

        }

        /// <summary>
        /// Gives the AnswerControlWPF focus. This is a do-nothing method: derived classes implement this
        /// method.
        /// </summary>
        public virtual void SetFocus()
        {

        }


        /// <summary>
        /// This sets styles in the ResourceDictionary pulled from the UI.xml. Derived classes implement this method.
        /// </summary>
        public virtual void SetStyles(ResourceDictionary Styles)
        {

        }
        #endregion

        #region Overlay-Related Method

        /// <summary>
        /// This sets the image in the answer control's overlay grid. Because this control is
        /// overlaid on a finished prod node image, it is assumed that the image set here is 
        /// transparent to show the background of the prod node image. This is a do-nothing
        /// method - derived classes implement it.
        /// </summary>
        /// <param name="NewImage">The image to set in the answer control's overlay grid.</param>
        public virtual void SetImage(BitmapImage NewImage, bool ForInfoLinkImage)
        {

        }

        public virtual void ShowPricing(AnswerPricing answerPricing, ParadigmPlusAppConfig configs, out LegendIcons iconUsed)
        {
            iconUsed = LegendIcons.None;
        }

        public virtual void ShowInvalidatedAnswers(LimitationList messages)
        {
        }

        public virtual void SetOverlayImage(BitmapImage imageToOverlay)
        {

        }
        #endregion
    }
}
