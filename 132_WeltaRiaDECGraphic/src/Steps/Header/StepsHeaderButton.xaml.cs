using ZALDETIA.CommonLibrary;
namespace WeltaRia.DECGraphic.Steps.Header
{
    using System.Collections.ObjectModel;
    using System.Windows;
    using System.Windows.Controls;


    public partial class StepsHeaderButton : UserControl
    {
        #region Events

        /// <summary>
        /// Occurs when [checked].
        /// </summary>
        public event System.EventHandler Checked;

        #endregion

        #region Public Properties

        /// <summary>
        /// Gets the IsChecked property to correspond to the radio button being checked or not.
        /// </summary>
        public bool? IsChecked
        {
            get
            {
                return radioButtonStepHeader.IsChecked;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is previous step.
        /// </summary>
        public bool IsPreviousStep
        {
            get { return (bool)GetValue(IsPreviousStepProperty); }
            set { SetValue(IsPreviousStepProperty, value); }
        }

        /// <summary>
        /// Set by StepsHeaderBreadCrumb for the steps before the selected one and never cleared
        /// here; it is for the button's look.
        /// </summary>
        public static DependencyProperty IsPreviousStepProperty = DependencyProperty.Register("IsPreviousStep", typeof(bool), typeof(StepsHeaderButton));

        /// <summary>
        /// Gets or sets a value indicating whether this instance is selected step.
        /// </summary>
        public bool IsSelectedStep
        {
            get { return (bool)GetValue(IsSelectedStepProperty); }
            set { SetValue(IsSelectedStepProperty, value); }
        }

        public static DependencyProperty IsSelectedStepProperty = DependencyProperty.Register("IsSelectedStep", typeof(bool), typeof(StepsHeaderButton));

        /// <summary>
        /// Gets or sets a value indicating whether this instance depicts a hard stop step.
        /// </summary>
        public bool StepHasHardStop
        {
            get { return (bool)GetValue(StepHasHardStopProperty); }
            set { SetValue(StepHasHardStopProperty, value); }
        }

        public static DependencyProperty StepHasHardStopProperty = DependencyProperty.Register("StepHasHardStop", typeof(bool), typeof(StepsHeaderButton));

        #endregion
    
        #region Public Constructors

        public StepsHeaderButton()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="StepsHeaderButton"/> class.
        /// </summary>
        /// <param name="stepDisplayName">The step display name.</param>
        public StepsHeaderButton(string stepDisplayName, Collection<ResourceDictionary> mergedDictionary, StopTypeEnum StopType) : this()
        {
            if(mergedDictionary != null)
            {
                foreach (var dictionary in mergedDictionary)
                {
                    this.Resources.MergedDictionaries.Add(dictionary);
                }
            }

            this.textBlockStepHeader.Text = stepDisplayName;
            // Only HardStop sets this flag; all other stop types leave it false.
            StepHasHardStop = StopType == StopTypeEnum.HardStop;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Handles the Checked event of the StepButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void StepButton_Checked(object sender, RoutedEventArgs e)
        {
            // Passes on only the Checked event of the inner radio button; unchecking is never
            // passed on.
            if (Checked != null)
            {
                Checked(this, e);
            }
        }

        #endregion
    }
}
