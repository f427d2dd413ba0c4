using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// An extended image class which triggers a request event by clicking on it.
    /// </summary>
    public class ImageBasedButton : Image
    {
        /// <summary>
        /// Identified by the dependency property
        /// </summary>
        public static readonly DependencyProperty IsImagePressedProperty =
            DependencyProperty.Register("IsImagePressed", typeof(bool), typeof(ImageBasedButton));

        /// <summary>
        /// The dependency property identifier
        /// </summary>
        public static readonly DependencyProperty PressedImageSourceProperty =
            DependencyProperty.Register("PressedImageSource", typeof(string), typeof(ImageBasedButton));

        /// <summary>
        /// The dependency property identifier
        /// </summary>
        public static readonly DependencyProperty MouseOverImageSourceProperty =
            DependencyProperty.Register("MouseOverImageSource", typeof(string), typeof(ImageBasedButton));

        /// <summary>
        /// Click event.
        /// </summary>
        public event RoutedEventHandler ImageClicked;

        /// <summary>
        /// Gets or sets a value indicating whether the image is pressed.
        /// </summary>
        /// <value><c>true</c> if this image is pressed; otherwise <c>false</c> .</value>
        public bool IsImagePressed
        {
            get { return (bool)GetValue(IsImagePressedProperty); }
            set { SetValue(IsImagePressedProperty, value); }
        }

        /// <summary>
        /// Gets or sets the "pressed image source".
        /// </summary>
        /// <value>The "pressed image source".</value>
        public string PressedImageSource
        {
            get
            {
                return (string)GetValue(PressedImageSourceProperty);
            }
            set
            {
                SetValue(PressedImageSourceProperty, value);
            }
        }

        /// <summary>
        /// Gets or sets the "mouse over image source".
        /// </summary>
        /// <value>The "mouse over image source".</value>
        public string MouseOverImageSource
        {
            get
            {
                return (string)GetValue(MouseOverImageSourceProperty);
            }
            set
            {
                SetValue(MouseOverImageSourceProperty, value);
            }
        }

        /// <summary>
        /// Provides class handling for the <see cref="E:System.Windows.UIElement.MouseLeftButtonDown"/> event that occurs when the left mouse button is pressed while the mouse pointer is over this element.
        /// </summary>
        /// <param name="e">The <see cref="T:System.Windows.Input.MouseButtonEventArgs"/> that contains the event data.</param>
        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            this.IsImagePressed = true;
        }

        /// <summary>
        /// Provides class handling for the <see cref="E:System.Windows.UIElement.MouseLeftButtonUp"/> event that occurs when the left mouse button is released while the mouse pointer is over this element.
        /// </summary>
        /// <param name="e">The <see cref="T:System.Windows.Input.MouseButtonEventArgs"/> that contains the event data.</param>
        protected override void OnMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonUp(e);
            // The pressed state is read before it is cleared, so the style resets even when no
            // click is raised.
            bool isLeftMouseDown = this.IsImagePressed;
            this.IsImagePressed = false;
            // Requires the pointer to still be over the image, so dragging off before release
            // cancels the click.
            if (this.IsMouseOver && isLeftMouseDown && this.ImageClicked != null)
            {
                this.ImageClicked(this, e);
            }
        }

        /// <summary>
        /// Provides class handling for the <see cref="E:System.Windows.UIElement.MouseEnter"/> event that occurs when the mouse pointer enters this element.
        /// </summary>
        /// <param name="e">The <see cref="T:System.Windows.Input.MouseEventArgs"/> that contains the event data.</param>
        protected override void OnMouseEnter(MouseEventArgs e)
        {
            base.OnMouseEnter(e);
            // Entering resets the pressed state too, so a press that started elsewhere and was
            // released over the image never counts as a click.
            this.IsImagePressed = false;
        }

        /// <summary>
        /// Provides class handling for the <see cref="E:System.Windows.UIElement.MouseLeave"/> event that occurs when the mouse pointer leaves this element.
        /// </summary>
        /// <param name="e">The <see cref="T:System.Windows.Input.MouseEventArgs"/> that contains the event data.</param>
        protected override void OnMouseLeave(MouseEventArgs e)
        {
            base.OnMouseLeave(e);
            // Leaving clears the pressed state, so the pressed look does not stay after the
            // pointer moves off.
            this.IsImagePressed = false;
        }
    }
}
