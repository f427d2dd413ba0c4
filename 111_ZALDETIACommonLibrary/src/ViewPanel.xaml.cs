/*
 * Contract letting a caller set a cancel button's WPF visibility.
 */
using System.Windows;
using System.Windows.Controls;

namespace ZALDETIA.CommonLibrary
{
    public interface IUpdatePKWPF
    {
        void SetCancelButtonVisibility(Visibility visibility);
    }
}
