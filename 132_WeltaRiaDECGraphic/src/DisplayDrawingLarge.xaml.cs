/*
 * Shows a drawing in a fixed window that fills the screen's work area. Both configured
 * constructors chain to the parameterless one, which sets position and size. Each then picks a
 * close-button style by whether the configuration is a steps configurator, and finishes in a
 * shared setup method. That method initializes the render control and copies the drawing
 * appearance settings from the app config. Dispose releases the render control.
 */
using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;

using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;

namespace WeltaRia.DECGraphic {
    /// <summary>
    /// Interaction logic for DisplayDrawingLarge.xaml
    /// </summary>
    public partial class DisplayDrawingLarge : System.Windows.Window,IDisposable {
        public DisplayDrawingLarge() {
            InitializeComponent();//must call the designer's initialize before setting window's window state

            WindowState = WindowState.Normal; //set the window to normal and set the height and width manually to a workable maximum size for a high resolution monitor
            ResizeMode = ResizeMode.NoResize;
            Top = 0;
            Left = 0;
            Height = SystemParameters.WorkArea.Height;  //use workarea instead of fullscreen to allow the window to display the close button
            Width = SystemParameters.WorkArea.Width;
        }

        /// <summary>
        /// Looks the close-button style up in the passed dictionary through UIHelper. The key is
        /// "StepsFullScreenImageCloseButton" for a steps configurator and "Close" otherwise.
        /// </summary>
        public DisplayDrawingLarge(CombinedProductSelectionAndDECConfiguration config, RenderControlConstructionParameters renderControlParams, ArrayList primeContainers, ResourceDictionary styles)
            : this() {

            if (config.IsStepsConfigurator) {
                btnClose.Style = UIHelper.GetStyle(StyleTarget.Control, "StepsFullScreenImageCloseButton", styles);
            } else {
                btnClose.Style = UIHelper.GetStyle(StyleTarget.Control, "Close", styles);
            }

            DisplayDrawingLargeSharedConstructor(config, renderControlParams, primeContainers);
        }

        public DisplayDrawingLarge(CombinedProductSelectionAndDECConfiguration config, RenderControlConstructionParameters renderControlParams, ArrayList primeContainers, Collection<ResourceDictionary> mergedDictionary)
            : this() {

            // The dictionaries are merged into the window's own resources before the lookups
            // below, so TryFindResource can see their keys. A null collection skips the merge, and
            // the lookup then searches only the window, application and theme resources.
            if (mergedDictionary != null) {
                foreach (ResourceDictionary rd in mergedDictionary) {
                    Resources.MergedDictionaries.Add(rd);
                }
            }

            if (config.IsStepsConfigurator) {
                object obj = TryFindResource("StepsFullScreenImageCloseButton");
                // If the key is missing or does not hold a Style, the button keeps whatever style
                // it already has and no error is raised.
                if (obj != null && obj is Style) {
                    btnClose.Style = (Style)obj;
                }
            } else {
                object obj = TryFindResource("BaseButtonClose"); ;
                if (obj != null && obj is Style) {
                    btnClose.Style = (Style)obj;
                }
            }

            DisplayDrawingLargeSharedConstructor(config, renderControlParams, primeContainers);
        }

        /// <summary>
        /// Passes the construction parameters to the render control first. It then sets the
        /// fallback background, the window fill colors and option, the custom background image and
        /// the line color, and assigns the prime containers last.
        /// </summary>
        private void DisplayDrawingLargeSharedConstructor(CombinedProductSelectionAndDECConfiguration config, RenderControlConstructionParameters renderControlParams, ArrayList primeContainers) {
            ctrlRenderControlContainer.InitializeRenderControl(renderControlParams);
            ctrlRenderControlContainer.FallbackBackgroundColor = config.ConfiguratorAppConfig.DrawingBackgroundColor;
            ctrlRenderControlContainer.WindowFillOption = config.ConfiguratorAppConfig.DrawingWindowFillOption;
            ctrlRenderControlContainer.WindowFillInnerColor = config.ConfiguratorAppConfig.DrawingWindowFillInnerColor;
            ctrlRenderControlContainer.WindowFillOuterColor = config.ConfiguratorAppConfig.DrawingWindowFillOuterColor;
            ctrlRenderControlContainer.WindowFillWithHotColor = config.ConfiguratorAppConfig.DrawingWindowFillWithHotColor;
            ctrlRenderControlContainer.CustomBackgroundImage = config.ConfiguratorAppConfig.CustomRenderBackgroundImage;
            ctrlRenderControlContainer.LineColorInsteadOfWhite = config.ConfiguratorAppConfig.DrawingLineColorInsteadOfWhite;
            ctrlRenderControlContainer.PrimeContainers = primeContainers;
        }

        /// <summary>
        /// Setting DialogResult works only on a window opened with ShowDialog; on a window opened
        /// with Show, WPF throws InvalidOperationException.
        /// </summary>
        private void btnClose_Click(object sender, RoutedEventArgs e) {
            DialogResult = true;
            Close();
        }


        /// <summary>
        /// Only the render control is released here. The close handler does not call this method,
        /// so whoever created the window must dispose it.
        /// </summary>
        public void Dispose(){
            ctrlRenderControlContainer.Dispose();
        }

    }
}
