using System;
using System.Collections.Generic;
using WeltaRia.Data;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// One answer offered for a QuestionInformation, as the question and answer display shows it. It
    /// carries the text shown and whichever object the answer stands for: a question or dimension
    /// Answer, a grille app or pattern, a product tree node or image, a mull type, option, value,
    /// mirror or extensible mull answer, a facing, stacking type, grow/keep size or a hard-coded
    /// yes/no. The "RespectingOverrides" members give the help, info link and marketing values with
    /// the library's answer display overrides (OverriddenProperties) applied over the answer's own.
    /// </summary>
    public class AnswerTag
    {
        public AnswerTag()
        {
            OverriddenProperties = new OverriddenAnswerDisplayProperties();
        }

        /// <summary>The text shown for the answer.</summary>
        public string AnswerText { get; set; }

        /// <summary>The tooltip shown for the answer.</summary>
        public string AdditionalInfo { get; set; }

        /// <summary>Whether the answer may show its hover (image and help) information.</summary>
        public bool CanDisplayHover { get; set; }

        /// <summary>The brand the answer belongs to; null when it has none of its own.</summary>
        public int? BrandID { get; set; }

        /// <summary>The integer ID of a product tree answer (category, windowset, brand).</summary>
        public int? IntID { get; set; }

        /// <summary>The sort order of a product tree answer.</summary>
        public int Order { get; set; }

        public Answer Answer { get; set; }
        public AGrilleApp GrilleApp { get; set; }
        public AGrillePattern GrillePattern { get; set; }
        public TreeNode TreeNode { get; set; }
        public IProductTreeImage ProductTreeImage { get; set; }
        public ProductTreeImageType? ProductTreeImageKind { get; set; }
        public WindowCallSizeAnswer CallSizeAnswer { get; set; }
        public ExtensibleMullAnswer ExtensibleMullAnswer { get; set; }
        public MullTypes? MullType { get; set; }
        public MullOption MullOption { get; set; }
        public Answer MullValue { get; set; }
        public bool IsCustomMullValue { get; set; }
        public CommonMirrorAnswer? MullMirror { get; set; }
        public FacingTypes? FacingType { get; set; }
        public StackingTypes? StackingType { get; set; }

        /// <summary>True for "grow as needed", false for "keep size"; null when the answer is not a sizing answer.</summary>
        public bool? GrowSize { get; set; }

        /// <summary>The value of a hard-coded yes/no answer; null when the answer is not one.</summary>
        public bool? HardcodedTrueFalseAnswer { get; set; }

        /// <summary>The backend name of the answer it stands for (a question or dimension answer, or a mull value).</summary>
        public string BackendName { get { return (Answer ?? MullValue)?.BackendName; } }

        /// <summary>The Guid the steps configurator's drop-down knows the answer by (Guid.Empty for its empty entry).</summary>
        public Guid UniqueIdentifier { get; set; }

        /// <summary>The marketing text loaded for the answer's tree node or windowset.</summary>
        public List<string> OriginalMarketingText { get; set; }

        /// <summary>The library's overrides of the answer's display properties; a null member leaves the original.</summary>
        public OverriddenAnswerDisplayProperties OverriddenProperties { get; set; }

        /// <summary>The object whose help and info link the answer shows.</summary>
        private IInfoLinkEntity InfoLinkSource
        {
            get
            {
                if (Answer != null) return Answer;
                if (MullValue != null) return MullValue;
                if (ExtensibleMullAnswer != null) return ExtensibleMullAnswer;
                if (ProductTreeImage != null) return ProductTreeImage;
                return null;
            }
        }

        private string OriginalHelpDescription
        {
            get
            {
                if (Answer != null) return Answer.HelpDescription;
                if (MullValue != null) return MullValue.HelpDescription;
                if (ExtensibleMullAnswer != null) return ExtensibleMullAnswer.HelpDescription;
                if (GrilleApp != null) return GrilleApp.HelpDescription;
                if (GrillePattern != null) return GrillePattern.HelpDescription;
                if (MullOption != null) return MullOption.HelpDescription;
                return null;
            }
        }

        private string OriginalHelpImage
        {
            get
            {
                if (Answer != null) return Answer.HelpImage;
                if (MullValue != null) return MullValue.HelpImage;
                if (ExtensibleMullAnswer != null) return ExtensibleMullAnswer.HelpImage;
                if (GrilleApp != null) return GrilleApp.HelpImage;
                if (GrillePattern != null) return GrillePattern.HelpImage;
                if (MullOption != null) return MullOption.HelpImage;
                return null;
            }
        }

        private OverriddenAnswerDisplayProperties Overrides
        {
            get { return OverriddenProperties ?? new OverriddenAnswerDisplayProperties(); }
        }

        public string HelpDescriptionRespectingOverrides
        {
            get { return OverriddenAnswerDisplayProperties.OverrideProperty(OriginalHelpDescription, Overrides.HelpDescription); }
        }

        public bool HelpDescriptionDefinedRespectingOverrides()
        {
            return !string.IsNullOrWhiteSpace(HelpDescriptionRespectingOverrides);
        }

        public string HelpImageRespectingOverrides
        {
            get { return OverriddenAnswerDisplayProperties.OverrideProperty(OriginalHelpImage, Overrides.HelpImage); }
        }

        public bool HelpImageDefinedRespectingOverrides()
        {
            return !string.IsNullOrWhiteSpace(HelpImageRespectingOverrides);
        }

        /// <summary>The picture the product tree holds for the answer (null when it has none).</summary>
        public System.IO.Stream HelpImageStream
        {
            get { return ProductTreeImage?.ImageStream; }
        }

        /// <summary>The built-in picture of an answer the program makes itself (a mull kind, yes or no, a facing, a sizing).</summary>
        public HardcodedImageType HelpImageHardCodedType
        {
            get
            {
                if (MullType == MullTypes.AlignedWith) return HardcodedImageType.AlignedWith;
                if (MullType == MullTypes.FactoryMull) return HardcodedImageType.FactoryMull;
                if (MullType == MullTypes.FieldMull) return HardcodedImageType.FieldMull;
                if (MullType == MullTypes.CommonFrame) return HardcodedImageType.CommonFrame;
                if (HardcodedTrueFalseAnswer.HasValue) return HardcodedTrueFalseAnswer.Value ? HardcodedImageType.Yes : HardcodedImageType.No;
                if (FacingType == FacingTypes.Left) return HardcodedImageType.LeftFacing;
                if (FacingType == FacingTypes.Right) return HardcodedImageType.RightFacing;
                if (GrowSize.HasValue) return GrowSize.Value ? HardcodedImageType.GrowAsNeeded : HardcodedImageType.KeepSize;
                return HardcodedImageType.None;
            }
        }

        public bool InfoLinkDefinedRespectingOverrides()
        {
            return !string.IsNullOrWhiteSpace(InfoLinkURLRespectingOverrides);
        }

        public bool InfoLinkIconDefinedRespectingOverrides()
        {
            return !string.IsNullOrWhiteSpace(InfoLinkIconURLRespectingOverrides);
        }

        public string InfoLinkURLRespectingOverrides
        {
            get { return OverriddenAnswerDisplayProperties.OverrideProperty(InfoLinkSource?.InfoLinkURL, Overrides.InfoLinkURL); }
        }

        public string InfoLinkIconURLRespectingOverrides
        {
            get { return OverriddenAnswerDisplayProperties.OverrideProperty(InfoLinkSource?.InfoLinkIconURL, Overrides.InfoLinkIconURL); }
        }

        public string InfoLinkToolTipMessageRespectingOverrides
        {
            get { return OverriddenAnswerDisplayProperties.OverrideProperty(InfoLinkSource?.InfoLinkToolTipMessage, Overrides.InfoLinkToolTipMessage); }
        }

        /// <summary>The marketing text with overrides applied; never null.</summary>
        public List<string> MarketingTextRespectingOverrides
        {
            get
            {
                return OverriddenAnswerDisplayProperties.OverrideProperty(OriginalMarketingText, Overrides.MarketingText) ?? new List<string>();
            }
        }

        /// <summary>The hover text of the answer (question answers and grille apps have one).</summary>
        public string HoverText
        {
            get
            {
                if (Answer != null) return Answer.HoverText;
                if (GrilleApp != null) return GrilleApp.HoverText;
                return null;
            }
        }

        /// <summary>True for the blank ("unanswered") answer of a question.</summary>
        public bool IsBlankAnswer()
        {
            return Answer != null && Answer.IsBlankAnswer();
        }

        /// <summary>
        /// The Guid the web configurator knows the answer by: the answer's ID for question and
        /// dimension answers, the tree node's unique ID for product tree answers; Guid.Empty for
        /// answers that have none.
        /// </summary>
        public Guid GetWebGuidIdentifier()
        {
            if (Answer != null) return Answer.ID;
            if (MullValue != null) return MullValue.ID;
            if (TreeNode != null) return TreeNode.UniqueID;
            return Guid.Empty;
        }

        public override string ToString()
        {
            return AnswerText;
        }
    }
}
