/*
 * A markup extension that returns a new LambdaValueConverter for each use, each holding the given
 * expression text.
 */
namespace WeltaRia.DECGraphic {
    using System;
    using System.Windows.Markup;
    
    public class LambdaValueConverterExtension : System.Windows.Markup.MarkupExtension {

        private string expression;

        public LambdaValueConverterExtension(string expression) {
            this.expression = expression;
        }

        public override object ProvideValue(System.IServiceProvider serviceProvider) {
            var v = new LambdaValueConverter() {
                Expression = expression
            };
            return v;
        }
    }
}
