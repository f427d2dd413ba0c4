/*
 * Shows one question row in the selection grid: the question text, its answer (masked when the
 * question asks for it), and a strip of icon images. Setting QuestionInfo pushes the locked and
 * grille-pattern state into the child elements and redraws the answer, and UpdateAnswerText writes
 * into that same QuestionInformation object before redrawing. Icon images in stackPanelIcons are
 * pooled: ImageTypes.None marks a free slot, ClearInfo frees them all, GetQuestionIconImage reuses
 * or creates one, and CopyImagesToStackPanel mirrors the used ones into another panel. The
 * context-menu handlers filter QA history logs by the question's group and name and show the
 * matches in a history viewer.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// This displays a question and its answer in a single row of the selection grid
    /// </summary>
    public partial class QuestionControlWPF : UserControl
    {
        
        #region fields
        //infolink access
        QuestionImage oInfolinkImage;

        //These fields store the properties of the same name
        WeltaRia.BusinessLogic.QuestionInformation m_oQuestionInfo;

        #endregion


        /// <summary>
        /// True only while an info-link icon has been assigned by AddInfoLinkIcon and the pointer
        /// is directly over that image. ClearInfo does not reset the field, so it keeps referring
        /// to the pooled image it last took.
        /// </summary>
        public virtual bool IsMouseOverInfoLinkImage()
        {
            return oInfolinkImage != null && oInfolinkImage.IsMouseDirectlyOver;
        }

        #region properties
        /// <summary>
        /// Set what question's info this control should display
        /// </summary>
        public QuestionInformation QuestionInfo
        {
            get
            {
                return m_oQuestionInfo;
            }

            // The value must not be null, because its QuestionClass is read at once. It is stored
            // first because RefreshAnswerDisplay reads m_oQuestionInfo rather than the value.
            set
            {
                m_oQuestionInfo = value;

                QuestionClass QC = value.QuestionClass;
                // Both the normal and the standalone grille pattern classes mark the border, so
                // the two look the same.
                brdQuestion.IsGrillePattern = (QC == QuestionClass.GrillePattern || QC == QuestionClass.StandaloneGrillePattern);

                // The lock state goes to all three visual parts so that each one's style can react
                // to it.
                bool IsLocked = m_oQuestionInfo.IsLocked;
                tbDisplayName.IsQuestionLocked = IsLocked;
                tbQuestionAnswer.IsQuestionLocked = IsLocked;
                brdQuestion.IsQuestionLocked = IsLocked;

                tbDisplayName.Text = m_oQuestionInfo.QuestionText;
                RefreshAnswerDisplay();
            }
        }

        /// <summary>
        /// Writes both texts into the shared QuestionInformation, so any other holder of the same
        /// object sees the new values. QuestionInfo must have been set first. A non-empty override
        /// text is what gets displayed; the plain answer text is kept underneath it.
        /// </summary>
        public void UpdateAnswerText(string AnswerText, string OverrideAnswerDisplayText)
        {
            m_oQuestionInfo.AnswerOverrideDisplayText = OverrideAnswerDisplayText;
            m_oQuestionInfo.AnswerText = AnswerText;
            RefreshAnswerDisplay();
        }

        /// <summary>Shows text entered outside the question (the unit complete display's comment) as its answer.</summary>
        public void UpdateAnswerByPlugin(string AnswerText)
        {
            // Passing null as the override clears any earlier override, so the given text itself
            // becomes what is displayed.
            UpdateAnswerText(AnswerText, null);
        }

        /// <summary>
        /// Picks the override text when it is non-empty, else the answer text. Then it masks the
        /// result if the question says so. Example: override "" and answer "ABC", with
        /// ObscureAnswer set and character '*', gives "***". The mask length follows the displayed
        /// text, so the length of the answer is still visible.
        /// </summary>
        private void RefreshAnswerDisplay()
        {
            string displayAnswerText = string.IsNullOrEmpty(m_oQuestionInfo.AnswerOverrideDisplayText)
                ? m_oQuestionInfo.AnswerText
                : m_oQuestionInfo.AnswerOverrideDisplayText;

            // Masking is skipped for a null or empty answer and when Question is null, so those
            // cases show the text unchanged.
            if (!string.IsNullOrEmpty(displayAnswerText) && m_oQuestionInfo.Question != null && m_oQuestionInfo.Question.ObscureAnswer)
            {
                tbQuestionAnswer.Text = new string(m_oQuestionInfo.Question.ObscureAnswerCharacter, displayAnswerText.Length);
            }
            else
            {
                tbQuestionAnswer.Text = displayAnswerText;
            }
        }

        #endregion

        /// <summary>
        /// InitializeComponent must run first, since every member that touches brdQuestion, the
        /// text blocks or the icon panel relies on those elements existing.
        /// </summary>
        public QuestionControlWPF(QuestionHeaderControlWPF ParentSection, CombinedProductSelectionAndDECConfiguration configuration)
        {
            InitializeComponent();
            
            this.ParentSection = ParentSection;
            Configuration = configuration;
        }

        //public properties
        public QuestionHeaderControlWPF ParentSection { get; set; }
        /// <summary>
        /// Set once by the constructor and read by AddIcon, the menu handlers and the Loaded
        /// handler, none of which check it for null.
        /// </summary>
        CombinedProductSelectionAndDECConfiguration Configuration { get; set; }

        public List<QuestionControlWPF> DiffersBreakoutQuestions { get; set; }

        /// <summary>
        /// Resets the row so it can be reused for another question. It deselects the row, takes the
        /// new parent, removes styles, sets the indent to 0 and frees the icons. QuestionInfo and
        /// the displayed texts stay as they are until QuestionInfo is set again.
        /// </summary>
        public void ClearInfo(QuestionHeaderControlWPF ParentSection)
        {
            this.Selected = false;

            this.ParentSection = ParentSection;
            this.DiffersBreakoutQuestions = null;

            //clear any default styles for this control
            brdQuestion.Style = null;

            tbDisplayName.Style = null;
            tbQuestionAnswer.Style = null;

            colIndent.Style = null;
            IndentationLevel = 0;

            //decommission any existing icon image controls
            foreach (QuestionImage oImage in stackPanelIcons.Children)
            {
                // Marking an image None frees its slot for GetQuestionIconImage while keeping the
                // control in the panel, so its click handler stays attached.
                oImage.ImageTypeEnum = ImageTypes.None;
            }

            // The strip stays hidden until AddIcon or AddInfoLinkIcon makes it visible again.
            stackPanelIcons.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Reading returns the border's state only; writing sets the border and both text blocks so
        /// they stay in step.
        /// </summary>
        public bool Selected
        {
            get
            {
                return brdQuestion.IsQuestionSelected;
            }

            set
            {
                brdQuestion.IsQuestionSelected = value;
                tbDisplayName.IsQuestionSelected = value;
                tbQuestionAnswer.IsQuestionSelected = value;
            }
        }

        /// <summary>
        /// Mirrors the used icons into another panel, reusing that panel's children by position. It
        /// first frees every destination image, then fills destination slot Count with each used
        /// source image in order. Example: source [None, Locked, InfoLink] and a destination with
        /// one child puts Locked in slot 0 and appends a new image for InfoLink. Destination
        /// children past Count stay at ImageTypes.None.
        /// </summary>
        public void CopyImagesToStackPanel(StackPanel DestinationStackPanel, MouseButtonEventHandler HandleIconClick, Style QuestionImageStyle)
        {
            //release any previous image owned by this control
            foreach (QuestionImage oImage in DestinationStackPanel.Children)
            {
                oImage.ImageTypeEnum = ImageTypes.None;
            }

            //copy the images to the destination stack panel
            int Count = 0;
            foreach (QuestionImage oImage in stackPanelIcons.Children)
            {
                // Free source slots are skipped, so the copied icons close up with no gaps.
                if (oImage.ImageTypeEnum != ImageTypes.None)
                {
                    QuestionImage oTargetImage;

                    //see if there is an existing image that can be reused
                    if (DestinationStackPanel.Children.Count > Count)
                    {
                        //reuse the existing image
                        oTargetImage = (QuestionImage)DestinationStackPanel.Children[Count];
                    }
                    else
                    {
                        //add an image
                        oTargetImage = new QuestionImage();
                        // The handler is attached only to newly created images. A reused
                        // destination image keeps the handler it was given when it was created.
                        oTargetImage.MouseLeftButtonDown += HandleIconClick;
                        DestinationStackPanel.Children.Add(oTargetImage);
                    }

                    // The style is assigned only when it differs, which avoids re-applying the
                    // same style to a reused image.
                    if (oTargetImage.Style != QuestionImageStyle)
                        oTargetImage.Style = QuestionImageStyle;
                    Count++;

                    //assign the source image's tooltip, imagetype, and point sizes to the target image
                    oTargetImage.ToolTip = oImage.ToolTip;
                    // Besides the image type, the cursor, tooltip, link source and Tag are copied,
                    // so a click on the copy can read the same InfoLinkInfo or LegendIcons value.
                    oTargetImage.Cursor = oImage.Cursor;
                    oTargetImage.InfoLinkSource = oImage.InfoLinkSource;
                    oTargetImage.ImageTypeEnum = oImage.ImageTypeEnum;
                    oTargetImage.Tag = oImage.Tag;
                }
            }
        }

        /// <summary>
        /// Scans from the last child back to the first and takes the first free slot it finds.
        /// Example: [Locked, None, None] returns the child at index 2. When no slot is free, a new
        /// image with the click handler is inserted at index 0.
        /// </summary>
        private QuestionImage GetQuestionIconImage(MouseButtonEventHandler HandleIconClick, Style QuestionImageStyle)
        {
            //see if this question image is already there
            QuestionImage oImage = null;
            for (int i = stackPanelIcons.Children.Count - 1; i >= 0; i--)
            {
                QuestionImage oThisImage = (QuestionImage)stackPanelIcons.Children[i];
                if (oThisImage.ImageTypeEnum == ImageTypes.None)
                {
                    //this question image is not being used, so use it now
                    oImage = oThisImage;
                    break;
                }
            }

            //create an image for this control
            if (oImage == null)
            {
                oImage = new QuestionImage();
                oImage.MouseLeftButtonDown += HandleIconClick;
                // Inserting at the front puts a newly created icon before the icons already in the
                // strip.
                stackPanelIcons.Children.Insert(0, oImage);
            }

            //assign the image's style
            if (oImage.Style != QuestionImageStyle)
                oImage.Style = QuestionImageStyle;

            return oImage;
        }

        /// <summary>
        /// Takes an icon slot and remembers it in oInfolinkImage. It uses ImageLocation when that
        /// file exists. Otherwise it falls back to "i.png", writing the embedded bitmap to that
        /// file once if it is absent. If the resource is null and the file is missing, the source
        /// still points to that path.
        /// </summary>
        public void AddInfoLinkIcon(string ImageLocation, InfoLinkInfo InfoLinkInfo, MouseButtonEventHandler HandleIconClick, string ToolTip, Style QuestionImageStyle)
        {
            stackPanelIcons.Visibility = Visibility.Visible;
            oInfolinkImage = GetQuestionIconImage(HandleIconClick, QuestionImageStyle);

            //assign the image properties
            if (!string.IsNullOrEmpty(ImageLocation) && File.Exists(ImageLocation))
            {
                oInfolinkImage.InfoLinkSource = ImageLocation; 
            }
            else
            {
                // The relative name is resolved against the process's current directory, so the
                // fallback file lives wherever that directory is.
                FileInfo InfoGif = new FileInfo("i.png");
                if (!InfoGif.Exists)
                {
                    System.Drawing.Bitmap i = WeltaRia.BusinessLogic.Resources.Resources.i;
                    if (i != null)
                    {
                        i.Save(InfoGif.FullName);
                    }
                }

                oInfolinkImage.InfoLinkSource = InfoGif.FullName;
            }

            // The Tag carries the InfoLinkInfo so the shared click handler can tell an info-link
            // click apart from a legend icon, whose Tag is a LegendIcons value.
            oInfolinkImage.ImageTypeEnum = ImageTypes.InfoLink;
            oInfolinkImage.Cursor = Cursors.Hand;
            oInfolinkImage.ToolTip = ToolTip;
            oInfolinkImage.Tag = InfoLinkInfo;
        }

        /// <summary>
        /// Legend icons get no hand cursor. Their tooltip can be replaced per icon type by text
        /// from the app configuration.
        /// </summary>
        public void AddIcon(LegendIcons IconType, MouseButtonEventHandler HandleIconClick, Style QuestionImageStyle)
        {
            stackPanelIcons.Visibility = Visibility.Visible;
            QuestionImage oImage = GetQuestionIconImage(HandleIconClick, QuestionImageStyle);
            
            //assign the image tag and view appropriately for this question
            oImage.Tag = IconType;
            oImage.Cursor = null;

            string customToolTipForIcon = LegendIconHelper.GetCustomToolTipForIcon(IconType, Configuration.ConfiguratorAppConfig);
            // False selects the question wording, not the group wording, for the preference
            // tooltips.
            SetStopType(IconType, oImage, QuestionImageStyle, false, customToolTipForIcon);
        }

        /// <summary>
        /// Maps a LegendIcons value to an ImageTypes value and a default tooltip. It is static so
        /// it can be used for images that do not belong to this control. NoIcon sets the type to
        /// None, which frees the slot, and leaves the tooltip untouched. A value without a case
        /// also ends as None, with the tooltip set to the custom text or null.
        /// </summary>
        public static void SetStopType(LegendIcons IconType, QuestionImage TargetImage, Style QuestionImageStyle, bool ForQuestionGroup, string customToolTipForIcon)
        {
            //assign the style if needed
            if (TargetImage.Style != QuestionImageStyle)
                TargetImage.Style = QuestionImageStyle;

            //assign icon type and tooltip
            ImageTypes iImageTypeEnum = ImageTypes.None;
            if (IconType != LegendIcons.NoIcon)
            {
                string sDefaultToolTip = null;
                switch (IconType)
                {
                    case LegendIcons.Locked:
                        iImageTypeEnum = ImageTypes.Locked;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.LockedQuestionToolTip;
                        break;
                    case LegendIcons.HardStop:
                        iImageTypeEnum = ImageTypes.HardStop;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.HardStopQuestionToolTip;
                        break;
                    case LegendIcons.SoftStop:
                        iImageTypeEnum = ImageTypes.SoftStop;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.SoftStopQuestionToolTip;
                        break;
                    case LegendIcons.CannotOrder:
                        iImageTypeEnum = ImageTypes.CannotOrder;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.CannotOrderQuestionToolTip;
                        break;
                    case LegendIcons.CannotCertify:
                        iImageTypeEnum = ImageTypes.CannotCertify;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.CannotCertifyQuestionToolTip;
                        break;
                    case LegendIcons.MatchesPreference:
                        iImageTypeEnum = ImageTypes.MatchesPreference;
                        // ForQuestionGroup changes only the two preference tooltips; every other
                        // icon has a single wording.
                        sDefaultToolTip = ForQuestionGroup
                            ? WeltaRia.DECGraphic.DecGraphicResources.Strings.MatchesPreferenceQuestionGroupToolTip
                            : WeltaRia.DECGraphic.DecGraphicResources.Strings.MatchesPreferenceToolTip;
                        break;
                    case LegendIcons.DoesNotMatchPreference:
                        iImageTypeEnum = ImageTypes.DoesNotMatchPreference;
                        sDefaultToolTip = ForQuestionGroup
                            ? WeltaRia.DECGraphic.DecGraphicResources.Strings.DoesNotMatchPreferenceQuestionGroupToolTip
                            : WeltaRia.DECGraphic.DecGraphicResources.Strings.DoesNotMatchPreferenceToolTip;
                        break;
                    case LegendIcons.MatchesAssessment:
                        iImageTypeEnum = ImageTypes.MatchesAssessment;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.MatchesAssessmentToolTip;
                        break;
                    case LegendIcons.Warning:
                        iImageTypeEnum = ImageTypes.Warning;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.AnswerWarningToolTip;
                        break;
                    case LegendIcons.AddsPromotion:
                        iImageTypeEnum = ImageTypes.AddsPromotion;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.AnswerAddsPromotionToolTip;
                        break;
                    case LegendIcons.RemovesPromotion:
                        iImageTypeEnum = ImageTypes.RemovesPromotion;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.AnswerRemovesPromotionToolTip;
                        break;
                    case LegendIcons.QuestionHasDefaultedAnswer:
                        iImageTypeEnum = ImageTypes.QuestionHasDefaultedAnswer;
                        sDefaultToolTip = WeltaRia.DECGraphic.DecGraphicResources.Strings.QuestionHasDefaultedAnswerTooltip;
                        break;
                }

                // A non-blank custom tooltip wins. Example: a custom text of "   " counts as
                // blank, so the resource default is used.
                TargetImage.ToolTip = string.IsNullOrWhiteSpace(customToolTipForIcon) ? sDefaultToolTip : customToolTipForIcon;
            }
            TargetImage.ImageTypeEnum = iImageTypeEnum;
        }

        /// <summary>
        /// Looks up the four styles by key in the given dictionary. SetNomenclatureStyles styles
        /// the same parts with the Nomenclature keys, and ClearInfo sets all four back to null.
        /// </summary>
        public void SetStyles(ResourceDictionary Styles)
        {
            brdQuestion.Style = UIHelper.GetStyle(StyleTarget.Border, "Question", Styles);
            tbDisplayName.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "QuestionText", Styles);
            tbQuestionAnswer.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AnswerText", Styles);
            colIndent.Style = UIHelper.GetStyle(StyleTarget.IndentColumnDefinition, "QuestionIndent", Styles);
        }

        public void SetNomenclatureStyles(ResourceDictionary styles)
        {
            brdQuestion.Style = UIHelper.GetStyle(StyleTarget.Border, "NomenclatureQuestion", styles);
            tbDisplayName.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "NomenclatureQuestionText", styles);
            tbQuestionAnswer.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "NomenclatureAnswerText", styles);
            colIndent.Style = UIHelper.GetStyle(StyleTarget.IndentColumnDefinition, "NomenclatureQuestionIndent", styles);
        }

        /// <summary>
        /// Follows the ParentSection links up to the header that has no parent. ParentSection must
        /// not be null, since it is dereferenced before the loop. Example: row → B → A with
        /// A.ParentSection null returns A.
        /// </summary>
        public QuestionHeaderControlWPF GetTopLevelParentSection()
        {
            QuestionHeaderControlWPF Parent = ParentSection;
            while (Parent.ParentSection != null)
            {
                Parent = Parent.ParentSection;
            }
            return Parent;
        }

        /// <summary>
        /// The indent lives on the column definition, so changing this moves the row content in the
        /// grid.
        /// </summary>
        public int IndentationLevel
        {
            get
            {
                return colIndent.IndentationLevel;
            }
            set
            {
                colIndent.IndentationLevel = value;
            }
        }
        #region events

        #region tbDisplayName_ToolTipOpening
        /// <summary>
        /// Both text blocks use the shared UIHelper handler so their tooltips behave the same way.
        /// </summary>
        private void tbDisplayName_ToolTipOpening(object sender, ToolTipEventArgs e)
        {
            UIHelper.TextBlock_ToolTipOpening(tbDisplayName, e);
        }
        #endregion


        #region tbQuestionAnswer_ToolTipOpening
        private void tbQuestionAnswer_ToolTipOpening(object sender, ToolTipEventArgs e)
        {
            UIHelper.TextBlock_ToolTipOpening(tbQuestionAnswer, e);
        }
        #endregion

        private void mnuViewQuestion_Click(object sender, RoutedEventArgs e)
        {
            // Nothing opens without a window group and question info. The dialog is shown modally,
            // owned by the configured parent window handle, and disposed by the using block.
            if (Configuration.WindowGroup != null && QuestionInfo != null)
            {
                using (FormQuestionAnswerViewer qav = new FormQuestionAnswerViewer(QuestionInfo, Configuration))
                    qav.ShowDialog(new WinFormsWindowHandleWrapper(Configuration.ParentWindowHandle));
            }
        }

        /// <summary>
        /// Gathers the "Show" entries for this question, meaning the rules that made it appear. It
        /// keeps only entries with an empty answer or the literal "All Grille Answers". Beginner,
        /// option-pack and grille classes search beginner logs; expert questions search expert
        /// logs.
        /// </summary>
        private void mnuViewLastRule_Click(object sender, RoutedEventArgs e)
        {
            // The list is created before the checks, so the count test below works, and the "no
            // history" message shows, even when nothing is collected.
            PkScriptHistoryList hist = new PkScriptHistoryList("QAHistory");
            if (Configuration.WindowGroup != null && QuestionInfo != null)
            {
                string sQuestionGroupName = null;
                string sQuestionName = null;
                bool beginnerQA = false;
                bool expertQA = false;
                switch (QuestionInfo.QuestionClass)
                {
                    case QuestionClass.BeginnerQuestionGroup:
                    case QuestionClass.BeginnerQuestion:
                    case QuestionClass.OptionPackQuestion:
                        // For these classes QuestionGroup and Question must be non-null, since
                        // their backend names are read directly.
                        sQuestionGroupName = QuestionInfo.QuestionGroup.BackendName;
                        sQuestionName = QuestionInfo.Question.BackendName;
                        beginnerQA = true;
                        break;

                    case QuestionClass.ExpertQuestion:
                        sQuestionGroupName = QuestionInfo.QuestionGroup.BackendName;
                        sQuestionName = QuestionInfo.Question.BackendName;
                        expertQA = true;
                        break;

                    case QuestionClass.Grille:
                    case QuestionClass.StandaloneGrille:
                        // Grille rows share the fixed group name "Grilles". Type and pattern rows
                        // use fixed question names instead of a backend name.
                        sQuestionGroupName = "Grilles";
                        sQuestionName = QuestionInfo.Question.BackendName;
                        beginnerQA = true;
                        break;

                    case QuestionClass.GrilleType:
                    case QuestionClass.StandaloneGrilleType:
                        sQuestionGroupName = "Grilles";
                        sQuestionName = "Grille Type";
                        beginnerQA = true;
                        break;

                    case QuestionClass.GrillePattern:
                    case QuestionClass.StandaloneGrillePattern:
                        sQuestionGroupName = "Grilles";
                        sQuestionName = "Grille Pattern";
                        beginnerQA = true;
                        break;

                    case QuestionClass.AddOn:
                    case QuestionClass.Finish:
                    case QuestionClass.Note:
                    case QuestionClass.Divider:
                    case QuestionClass.Attachment:
                        // These question/answer can never satisfy a rule
                        break;
                    default:
                        break;
                }

                // Classes that set neither flag collect nothing, so the message box below is
                // shown.
                if (beginnerQA || expertQA) // one of these two must be true
                {
                    // Each log returned for the chosen flags is filtered in turn. The casts to
                    // QAHistoryEntry run only after the Action test passes, and only those
                    // matching entries are appended.
                    foreach (PkScriptHistoryList pkSL in ConfigurationSessionHelper.GetAllQAHistoryLogs(Configuration.WindowGroup, beginnerQA, expertQA))
                        hist.AddRange(from obj in pkSL
                                      where obj.Action == "Show" && ((QAHistoryEntry)obj).QuestionGroup == sQuestionGroupName && ((QAHistoryEntry)obj).Question == sQuestionName &&
                                      (string.IsNullOrEmpty(((QAHistoryEntry)obj).Answer) || ((QAHistoryEntry)obj).Answer == "All Grille Answers")
                                      select obj);
                }
            }
            if (hist.Count > 0)
            {
                // The viewer is shown modally and reads only the collected entries.
                PkScriptHistoryViewer hv = new PkScriptHistoryViewer(Configuration.FormIcon);
                hv.Initialize(hist);
                hv.ShowDialog();
            }
            else
                MessageBox.Show(DecGraphicResources.Strings.NoRuleHistoryMessage, DecGraphicResources.Strings.NoRuleHistoryCaption);
        }

        /// <summary>
        /// Uses the same class-to-name mapping as mnuViewLastRule_Click, but keeps "InitialSet" and
        /// "Set" entries whatever their answer, which lists the rules that gave this question an
        /// answer.
        /// </summary>
        private void mnuViewLastRuleAnswer_Click(object sender, RoutedEventArgs e)
        {
            PkScriptHistoryList hist = new PkScriptHistoryList("QAHistory");
            if (Configuration.WindowGroup != null && QuestionInfo != null)
            {
                string sQuestionGroupName = null;
                string sQuestionName = null;
                bool beginnerQA = false;
                bool expertQA = false;
                switch (QuestionInfo.QuestionClass)
                {
                    case QuestionClass.BeginnerQuestionGroup:
                    case QuestionClass.BeginnerQuestion:
                    case QuestionClass.OptionPackQuestion:
                        sQuestionGroupName = QuestionInfo.QuestionGroup.BackendName;
                        sQuestionName = QuestionInfo.Question.BackendName;
                        beginnerQA = true;
                        break;

                    case QuestionClass.ExpertQuestion:
                        sQuestionGroupName = QuestionInfo.QuestionGroup.BackendName;
                        sQuestionName = QuestionInfo.Question.BackendName;
                        expertQA = true;
                        break;

                    case QuestionClass.Grille:
                    case QuestionClass.StandaloneGrille:
                        sQuestionGroupName = "Grilles";
                        sQuestionName = QuestionInfo.Question.BackendName;
                        beginnerQA = true;
                        break;

                    case QuestionClass.GrilleType:
                    case QuestionClass.StandaloneGrilleType:
                        sQuestionGroupName = "Grilles";
                        sQuestionName = "Grille Type";
                        beginnerQA = true;
                        break;

                    case QuestionClass.GrillePattern:
                    case QuestionClass.StandaloneGrillePattern:
                        sQuestionGroupName = "Grilles";
                        sQuestionName = "Grille Pattern";
                        beginnerQA = true;
                        break;

                    case QuestionClass.AddOn:
                    case QuestionClass.Finish:
                    case QuestionClass.Note:
                    case QuestionClass.Divider:
                    case QuestionClass.Attachment:
                        // These question/answer can never satisfy a rule
                        break;
                    default:
                        break;
                }

                if (beginnerQA || expertQA) // one of these two must be true
                {
                    // Matching is on the group and question names only, so every set entry
                    // recorded for this question in the selected logs is included.
                    foreach (PkScriptHistoryList pkSL in ConfigurationSessionHelper.GetAllQAHistoryLogs(Configuration.WindowGroup, beginnerQA, expertQA))
                        hist.AddRange(from obj in pkSL
                                      where (obj.Action == "InitialSet" || obj.Action == "Set") &&
                                       ((QAHistoryEntry)obj).QuestionGroup == sQuestionGroupName && ((QAHistoryEntry)obj).Question == sQuestionName
                                      select obj);
                }
            }
            if (hist.Count > 0)
            {
                PkScriptHistoryViewer hv = new PkScriptHistoryViewer(Configuration.FormIcon);
                hv.Initialize(hist);
                hv.ShowDialog();
            }
            else
                MessageBox.Show(DecGraphicResources.Strings.NoRuleHistoryMessage, DecGraphicResources.Strings.NoRuleHistoryCaption);
        }
        #endregion
        /// <summary>
        /// Created only in the Loaded handler, and only when the history feature or debug mode is
        /// on.
        /// </summary>
        ContextMenuHelper contextMenuHelper;
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            //Only load these context menus if the features are enabled
            //Or if debug mode is true (so that debug devs can see these menus without changing the flag)
            if (Configuration.ConfiguratorAppConfig.CanViewQAScriptHistory || Configuration.Debug)
            {
				// A single helper adds every menu for this row, including the debug item, which is
				// added even when the history feature is off.
				contextMenuHelper = new ContextMenuHelper(Configuration);

                //Only add these menu options if the customer has enabled them
                if (Configuration.ConfiguratorAppConfig.CanViewQAScriptHistory)
                {
                    // Grid_1 gets the item listing the rules that showed the question, and Grid_2
                    // the item listing the rules that set its answer.
                    contextMenuHelper.AddContextMenu(this.Grid_1, mnuViewLastRule_Click, DecGraphicResources.Strings.ViewRulesToShowThisQuestion);
                    contextMenuHelper.AddContextMenu(this.Grid_2, mnuViewLastRuleAnswer_Click, DecGraphicResources.Strings.ViewRulesToSetAnAnswerForThisQuestion);                    
				}

                //Only used in debug by the development team. This option can be changed without updating the flag
                if (Configuration.Debug)
                {
					// In debug mode Grid_1 also gets the view-question item, whose handler opens
					// the question and answer viewer dialog.
					contextMenuHelper.AddContextMenu(this.Grid_1, mnuViewQuestion_Click, DecGraphicResources.Strings.ViewQuestion);
                }
            }
        }
    }
}
