/*
 * Callbacks a unit-complete display makes into its host. It passes its comment and quantity text
 * boxes on text changes, focus and key-up, and it reports the chosen mull or finish action or a
 * return to the main configurator.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media.Animation;
using System.Windows.Input;

namespace WeltaRia.DECGraphic
{
    internal interface IUnitIsCompleteDisplayHost
    {
        void OnUnitIsCompleteCommentTextChanged(TextBox CommentField);
        void OnUnitIsCompleteQuantityTextChanged(TextBox QuantityField);
        void OnUnitIsCompleteQuantityGotFocus(TextBox QuantityField);
        void OnUnitIsCompleteQuantityPreviewKeyUp(TextBox QuantityField, KeyEventArgs e);

        void OnUnitIsCompleteMullOrFinish(PostSubconfiguratorAction action);

        void OnUnitIsCompleteReturnToMainConfigurator();
    }
}
