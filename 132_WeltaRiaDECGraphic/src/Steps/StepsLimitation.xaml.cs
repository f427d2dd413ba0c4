/*
 * Shows one limitation message as a control, derives from its level whether it counts as hard, and
 * forwards a left click on it to whoever holds LimitationClicked, passing along the limitation it
 * was built from.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic.Steps
{
	#region StepsLimitation
	public partial class StepsLimitation : UserControl
	{

		public static DependencyProperty IsWithinQuestionWrapperProperty = DependencyProperty.Register("IsWithinQuestionWrapper", typeof(bool), typeof(StepsLimitation));
		public bool IsWithinQuestionWrapper
		{
			get { return (bool)GetValue(IsWithinQuestionWrapperProperty); }
			set { SetValue(IsWithinQuestionWrapperProperty, value); }
		}

		public static DependencyProperty IsHardLimitationProperty = DependencyProperty.Register("IsHardLimitation", typeof(bool), typeof(StepsLimitation));
		public bool IsHardLimitation
		{
			get { return (bool)GetValue(IsHardLimitationProperty); }
			set { SetValue(IsHardLimitationProperty, value); }
		}



		/// <summary>
		/// Plain delegate field rather than an event, so the host assigns or combines handlers
		/// directly; when it is null, clicks do nothing.
		/// </summary>
		public LimitationClickedEventHandler LimitationClicked;

		private Limitations _limitation;

		public StepsLimitation()
		{
			InitializeComponent();
		}

		public StepsLimitation(Limitations limitation, bool fromQuestion) : this()
		{
			_limitation = limitation;
			// Any level other than Black or Red gives true; Black and Red give false.
			IsHardLimitation = limitation.LimitationLevel != LimitationLevels.Black && limitation.LimitationLevel != LimitationLevels.Red;
			IsWithinQuestionWrapper = fromQuestion;
			textBlockLimitationMessage.Text = limitation.Message;
		}

		private void borderLimitationInQuestion_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
		{
			// Raise limitation click
			if (LimitationClicked != null)
			{
				// The parameterless constructor leaves _limitation null, so the event arguments
				// then carry null.
				LimitationClicked(this, new LimitationClickedEventArgs(_limitation));
			}
		}
	}
	#endregion // StepsLimitation
}
