/*
 * Registers a bool dependency property named IsQuestionLocked with UserControl as owner; passing
 * null metadata leaves its default at false.
 */
namespace WeltaRia.DECGraphic.Steps
{
    using System.Diagnostics.CodeAnalysis;
    using System.Windows;
    using System.Windows.Controls;
    using WeltaRia.BusinessLogic.Resources;

    public static class StepsHelperMethods
    {
        #region Steps Dependency Properties

        //Create the dependency properties
        public static DependencyProperty IsQuestionLockedProperty =
            DependencyProperty.Register("IsQuestionLocked", typeof(bool), typeof(UserControl), null);

        #endregion Steps Dependency Properties
    }
}
