/*
 * Shows one limitation message as an image beside its text. Selection and top-of-list flags go to
 * both borders so they highlight together. Setting Message fills the text, adding the location in
 * front when there is one, and passes the limitation level to the image as an int. The owner
 * supplies styles through SetStyles. A left click raises MessageSelected and then MessageClicked.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    public partial class MessageControlWPF : UserControl
    {
        #region Events

        /// <summary>
        /// Both events are raised together on a left click, and only when both have handlers.
        /// </summary>
        public event MessageControlEventHandlerWPF MessageSelected;
        public event MessageControlEventHandlerWPF MessageClicked;
        #endregion

        #region Member variables

        Limitations m_oMessage;
        #endregion

        #region Properties
                    
        public Limitations Message
        {
            get
            {
                return m_oMessage;
            }
            set
            {
                // The value must not be null, because its Location is read right away.
                m_oMessage = value;

                //For non-builder
                if (string.IsNullOrEmpty(m_oMessage.Location))
                {
                    tbMessage.Text = m_oMessage.Message;
                }
                else
                {
                    // Example: Location "Unit 3" and Message "Too wide" give "Unit 3 Too wide".
                    tbMessage.Text = m_oMessage.Location + " " + m_oMessage.Message;
                }

                // The image receives the level enum as its integer value.
                imgMessage.LimitationLevel = Convert.ToInt32(m_oMessage.LimitationLevel);
            }

        }
        #endregion

        #region Constructor
        public MessageControlWPF()
        {
            InitializeComponent();
        }
        #endregion

        #region Public Methods

        //Multiple messages will share the same style object to save memory

        public void SetStyles(Style ImageBorderStyle, Style ImageStyle, Style MessageBorderStyle, Style MessageTextStyle)
        {
            brdImage.Style = ImageBorderStyle;
            imgMessage.Style = ImageStyle;

            brdMessage.Style = MessageBorderStyle;
            tbMessage.Style = MessageTextStyle;
        }

        /// <summary>
        /// This is write-only, and the same flag goes to both borders so the image and the text
        /// highlight together.
        /// </summary>
        public bool IsSelected
        {
            set
            {
                brdMessage.IsSelected = value;
                brdImage.IsSelected = value;
            }
        }

        public bool IsTopMessage
        {
            set
            {
                brdMessage.IsTopMessage = value;
                brdImage.IsTopMessage = value;
            }
        }
        #endregion

        #region Event Handlers

        private void UserControl_MouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            if (MessageSelected != null && MessageClicked != null)
            {
                MessageSelected(this);
                MessageClicked(this);
            }
        }

        private void UserControl_MouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            //stop this event from bubbling up to the parent because we only apply double click at the parent
            e.Handled = true;
        }
        #endregion
    }
}
