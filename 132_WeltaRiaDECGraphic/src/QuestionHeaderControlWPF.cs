// QuestionHeaderControlWPF: the header of one section of the configurator's questions: a toggle that
// expands or collapses the section, its name, its info-link icons and an optional button, above the
// section's questions and subsections. Built in code, without markup.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    public partial class QuestionHeaderControlWPF : UserControl
    {
        /// <summary>Asks the host whether the section may expand or collapse; false keeps it as it is.</summary>
        public delegate bool QuestionHeaderExpandedChanging(QuestionHeaderControlWPF SectionChanging, bool IsExpanded);
        public delegate void HeaderButtonClicked(QuestionHeaderControlWPF Source);

        public event QuestionHeaderExpandedChanging HandleExpandedChanging;
        public event HeaderButtonClicked HandleHeaderButtonClicked;

        private readonly ToggleButton toggleExpanded = new ToggleButton();
        private readonly TextBlock tbSectionName = new TextBlock();
        private readonly StackPanel stackPanelIcons = new StackPanel { Orientation = Orientation.Horizontal };
        private readonly Button butHeader = new Button { Visibility = Visibility.Collapsed };
        private QuestionSectionInformation m_oSectionInformation;
        private bool m_bExpanded = true;

        public QuestionHeaderControlWPF()
        {
            stackPanelQuestions = new StackPanel();
            DockPanel header = new DockPanel();
            DockPanel.SetDock(toggleExpanded, Dock.Left);
            DockPanel.SetDock(butHeader, Dock.Right);
            DockPanel.SetDock(stackPanelIcons, Dock.Right);
            header.Children.Add(toggleExpanded);
            header.Children.Add(butHeader);
            header.Children.Add(stackPanelIcons);
            header.Children.Add(tbSectionName);
            StackPanel content = new StackPanel();
            content.Children.Add(header);
            content.Children.Add(stackPanelQuestions);
            Content = content;

            toggleExpanded.IsChecked = true;
            toggleExpanded.Click += (sender, e) =>
            {
                bool expand = toggleExpanded.IsChecked == true;
                if (HandleExpandedChanging != null && !HandleExpandedChanging(this, expand))
                {
                    toggleExpanded.IsChecked = m_bExpanded;
                    return;
                }
                IsActuallyExpanded = expand;
            };
            butHeader.Click += (sender, e) =>
            {
                if (HandleHeaderButtonClicked != null)
                {
                    HandleHeaderButtonClicked(this);
                }
            };
        }

        public QuestionHeaderControlWPF(CombinedProductSelectionAndDECConfiguration configuration)
            : this()
        {
            Configuration = configuration;
        }

        /// <summary>The panel that holds the section's question controls and subsections, in order.</summary>
        public StackPanel stackPanelQuestions { get; private set; }

        public CombinedProductSelectionAndDECConfiguration Configuration { get; set; }

        /// <summary>The section this one is a subsection of; null for a top-level section.</summary>
        public QuestionHeaderControlWPF ParentSection { get; set; }

        /// <summary>The section's name, type and questions; its name is the header's text.</summary>
        public QuestionSectionInformation QuestionSectionInformation
        {
            get { return m_oSectionInformation; }
            set
            {
                m_oSectionInformation = value;
                tbSectionName.Text = value != null ? value.SectionName : string.Empty;
            }
        }

        /// <summary>Whether the section's questions are shown.</summary>
        public bool IsActuallyExpanded
        {
            get { return m_bExpanded; }
            set
            {
                m_bExpanded = value;
                toggleExpanded.IsChecked = value;
                stackPanelQuestions.Visibility = value ? Visibility.Visible : Visibility.Collapsed;
            }
        }

        /// <summary>Empties the header so that it can be used for another section.</summary>
        public void ClearInfo()
        {
            foreach (QuestionHeaderControlWPF subsection in GetSubsectionControls())
            {
                subsection.ParentSection = null;
            }
            stackPanelQuestions.Children.Clear();
            stackPanelIcons.Children.Clear();
            butHeader.Visibility = Visibility.Collapsed;
            QuestionSectionInformation = null;
            ParentSection = null;
            IsActuallyExpanded = true;
            toggleExpanded.IsEnabled = true;
        }

        /// <summary>Adds a question control or a subsection below the ones already there.</summary>
        public void AddQuestionToUI(UIElement questionOrSection)
        {
            QuestionHeaderControlWPF subsection = questionOrSection as QuestionHeaderControlWPF;
            if (subsection != null)
            {
                subsection.ParentSection = this;
            }
            stackPanelQuestions.Children.Add(questionOrSection);
        }

        /// <summary>The section's own question controls, in the order they are shown.</summary>
        public List<QuestionControlWPF> GetQuestionControls()
        {
            return stackPanelQuestions.Children.OfType<QuestionControlWPF>().ToList();
        }

        /// <summary>The section's question controls, each followed by its differs breakout questions when asked for.</summary>
        public List<QuestionControlWPF> GetQuestionControls(bool includeDiffersBreakoutQuestions)
        {
            List<QuestionControlWPF> questions = new List<QuestionControlWPF>();
            foreach (QuestionControlWPF question in GetQuestionControls())
            {
                questions.Add(question);
                if (includeDiffersBreakoutQuestions && question.DiffersBreakoutQuestions != null)
                {
                    questions.AddRange(question.DiffersBreakoutQuestions.Where(q => !questions.Contains(q)));
                }
            }
            return questions;
        }

        public List<QuestionControlWPF> GetQuestionControlsReversed()
        {
            List<QuestionControlWPF> questions = GetQuestionControls();
            questions.Reverse();
            return questions;
        }

        public List<QuestionHeaderControlWPF> GetSubsectionControls()
        {
            return stackPanelQuestions.Children.OfType<QuestionHeaderControlWPF>().ToList();
        }

        public bool HasQuestionControls()
        {
            return stackPanelQuestions.Children.OfType<QuestionControlWPF>().Any();
        }

        /// <summary>The question control at the index among the section's children; null when there is none there.</summary>
        public QuestionControlWPF GetQuestionByIndex(int index)
        {
            if (index < 0 || index >= stackPanelQuestions.Children.Count)
            {
                return null;
            }
            return stackPanelQuestions.Children[index] as QuestionControlWPF;
        }

        public int IndexOfQuestion(QuestionControlWPF question)
        {
            return stackPanelQuestions.Children.IndexOf(question);
        }

        /// <summary>Whether the question is in this section or one of its subsections.</summary>
        public bool ContainsQuestion(QuestionControlWPF question)
        {
            return question != null && GetAllQuestionControls().Contains(question);
        }

        /// <summary>
        /// The question shown before the given one in this section and its subsections; with none given,
        /// the last one. Null when there is none.
        /// </summary>
        public QuestionControlWPF GetQuestionPreviousTo(QuestionControlWPF question)
        {
            List<QuestionControlWPF> questions = GetAllQuestionControls();
            int index = question == null ? questions.Count : questions.IndexOf(question);
            return index > 0 ? questions[index - 1] : null;
        }

        private List<QuestionControlWPF> GetAllQuestionControls()
        {
            List<QuestionControlWPF> questions = new List<QuestionControlWPF>();
            foreach (UIElement child in stackPanelQuestions.Children)
            {
                if (child is QuestionControlWPF)
                {
                    questions.Add((QuestionControlWPF)child);
                }
                else if (child is QuestionHeaderControlWPF)
                {
                    questions.AddRange(((QuestionHeaderControlWPF)child).GetAllQuestionControls());
                }
            }
            return questions;
        }

        public void SetToggleButtonEnabled(bool enabled)
        {
            toggleExpanded.IsEnabled = enabled;
        }

        /// <summary>Shows the header's button, which raises HandleHeaderButtonClicked.</summary>
        public void SetButtonText(string text, string toolTip, Style style)
        {
            butHeader.Content = text;
            butHeader.ToolTip = toolTip;
            if (style != null)
            {
                butHeader.Style = style;
            }
            butHeader.Visibility = Visibility.Visible;
        }

        public void SetStyles(ResourceDictionary styles, bool isUnitConfigurator)
        {
            ApplyStyles(styles);
        }

        public void SetNomenclatureStyles(ResourceDictionary styles, bool isUnitConfigurator)
        {
            ApplyStyles(styles);
        }

        private void ApplyStyles(ResourceDictionary styles)
        {
            if (!Resources.MergedDictionaries.Contains(styles))
            {
                Resources.MergedDictionaries.Add(styles);
            }
        }

        /// <summary>Adds an info-link icon to the header; its Tag carries the info link for the click handler.</summary>
        public void AddInfoLinkIcon(string imageLocation, InfoLinkInfo infoLinkInfo, MouseButtonEventHandler handleIconClick, string toolTip, Style imageStyle)
        {
            QuestionImage image = new QuestionImage();
            if (imageStyle != null)
            {
                image.Style = imageStyle;
            }
            if (!string.IsNullOrEmpty(imageLocation) && File.Exists(imageLocation))
            {
                image.InfoLinkSource = imageLocation;
            }
            image.ImageTypeEnum = ImageTypes.InfoLink;
            image.Cursor = Cursors.Hand;
            image.ToolTip = toolTip;
            image.Tag = infoLinkInfo;
            image.MouseLeftButtonDown += handleIconClick;
            stackPanelIcons.Children.Insert(0, image);
        }
    }
}
