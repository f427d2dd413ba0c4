// SingleConverter and MultiConverter, used by their one caller, LambdaExtension.ProvideValue, which makes
// them from its Forward and Backward expression texts and the markup's type resolver. Both parse and compile
// their expressions through LambdaValueConverter and LambdaMultiValueConverter (LambdaParser over
// System.Linq.Dynamic), so "$" stands for a double quote and each expression is compiled once, on its first
// use.
namespace WeltaRia.DECGraphic {
    using System;
    using System.Globalization;
    using System.Windows.Data;
    using System.Windows.Markup;

    /// <summary>
    /// The converter LambdaExtension gives a Binding. Convert evaluates the forward expression and ConvertBack the
    /// backward one, each with a single parameter named "param".
    /// </summary>
    internal class SingleConverter : IValueConverter {

        private readonly LambdaValueConverter forward;

        private readonly LambdaValueConverter backward;

        /// <param name="resolver">The markup's type resolver. The lambda parsing these converters share takes
        /// none, so it is not used.</param>
        public SingleConverter(string forward, string backward, IXamlTypeResolver resolver) {
            this.forward = new LambdaValueConverter { Expression = forward };
            this.backward = new LambdaValueConverter { Expression = backward };
        }

        /// <summary>
        /// As LambdaValueConverter: "param" is typed to the first call's targetType, and a string target turns the
        /// value into text first.
        /// </summary>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture) {
            return this.forward.Convert(value, targetType, parameter, culture);
        }

        /// <summary>
        /// Without a backward expression this throws NotImplementedException, as LambdaValueConverter's
        /// ConvertBack does. Otherwise the backward expression is evaluated the way Convert evaluates the forward
        /// one, with "param" typed to the first call's targetType (the source's type).
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture) {
            if (string.IsNullOrEmpty(this.backward.Expression)) {
                throw new NotImplementedException();
            }
            return this.backward.Convert(value, targetType, parameter, culture);
        }
    }

    /// <summary>
    /// The converter LambdaExtension gives a MultiBinding or a BindingExtension. Convert evaluates the forward
    /// expression over the values (param1, param2 and so on) and ConvertBack the backward one over the one value
    /// ("param").
    /// </summary>
    internal class MultiConverter : IMultiValueConverter {

        private readonly LambdaMultiValueConverter forward;

        private readonly LambdaValueConverter backward;

        /// <param name="resolver">The markup's type resolver. The lambda parsing these converters share takes
        /// none, so it is not used.</param>
        public MultiConverter(string forward, string backward, IXamlTypeResolver resolver) {
            this.forward = new LambdaMultiValueConverter { Expression = forward };
            this.backward = new LambdaValueConverter { Expression = backward };
        }

        /// <summary>
        /// As LambdaMultiValueConverter: one parameter per value, each typed to the runtime type of its value in the first call.
        /// </summary>
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture) {
            return this.forward.Convert(values, targetType, parameter, culture);
        }

        /// <summary>
        /// Without a backward expression this throws NotImplementedException, as LambdaMultiValueConverter's
        /// ConvertBack does. Otherwise the backward expression is evaluated with "param" typed object, there
        /// being one value and several target types, and its result is cast to object[] (the values for the
        /// bindings, in order), so a result that is neither null nor an array of reference-type items throws
        /// InvalidCastException.
        /// </summary>
        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture) {
            if (string.IsNullOrEmpty(this.backward.Expression)) {
                throw new NotImplementedException();
            }
            return (object[])this.backward.Convert(value, typeof(object), parameter, culture);
        }
    }
}
