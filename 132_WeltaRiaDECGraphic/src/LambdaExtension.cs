/*
 * A markup extension that picks a lambda converter type from the object it is set on. It uses
 * SingleConverter for a Binding, and MultiConverter for a MultiBinding or a BindingExtension.
 * Forward and Backward are passed through with the XAML type resolver.
 */
namespace WeltaRia.DECGraphic {
    using System;
    using System.Windows.Data;
    using System.Windows.Markup;

    public class LambdaExtension : System.Windows.Markup.MarkupExtension {
        public string Forward { get; set; }
        public string Backward { get; set; }

        public LambdaExtension() {
        }

        public LambdaExtension(string forward) {
            this.Forward = forward;
        }

        public override object ProvideValue(IServiceProvider isp) {
            IProvideValueTarget target = Generic.GetService<IProvideValueTarget>(isp);
            IXamlTypeResolver resolver = Generic.GetService<IXamlTypeResolver>(isp);
            if (target.TargetObject is System.Windows.Data.Binding) {
                return new SingleConverter(Forward, Backward, resolver);
            }
            if (target.TargetObject is MultiBinding) {
                return new MultiConverter(Forward, Backward, resolver);
            }
            if (target.TargetObject is BindingExtension) {
                return new MultiConverter(Forward, Backward, resolver);
            }
            // Any other target object gets null.
            return null;
        }
    }
}
