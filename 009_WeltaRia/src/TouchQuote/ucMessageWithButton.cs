// ucMessageWithButton, used by AppointmentButton, ucTouchQuoteAssessmentGrid and AssessmentRowInfo: a tap-to-start
// prompt (the first project, the first line): one button that shows the message and raises OnClick.
using System;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.TouchQuote
{
    internal class ucMessageWithButton : UserControl
    {
        public event EventHandler OnClick;

        private readonly Button m_oButton = new Button();
        private readonly TextBlock m_oText = new TextBlock { TextWrapping = TextWrapping.Wrap, TextAlignment = TextAlignment.Center };

        public ucMessageWithButton()
        {
            m_oButton.Content = m_oText;
            m_oButton.Click += (s, e) => { if (OnClick != null) OnClick(this, EventArgs.Empty); };
            Content = m_oButton;
        }

        /// <summary>Shows Message with the "MessageWithButton" styles of the given dictionary.</summary>
        public void Initialize(ResourceDictionary Styles, string Message)
        {
            m_oText.Text = Message;
            m_oButton.Style = UIHelper.GetStyle(StyleTarget.Button, "MessageWithButton", Styles);
            m_oText.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "MessageWithButton", Styles);
        }
    }
}
