/*
 * An IValueConverter that compiles its Expression text once into a one-parameter delegate named
 * param, and then calls it for each converted value.
 */
namespace WeltaRia.DECGraphic {
    using System;
    using System.Windows.Data;
    using System.Linq.Expressions;
    using System.Windows;
    
    internal class LambdaValueConverter : System.Windows.Data.IValueConverter {
        
        private LambdaParser parser;
        
        private System.Delegate func;

        public string Expression { get; set; }

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture) {
            if ((this.parser == null)) {
                this.parser = new LambdaParser(this.Expression, true);
                // The parameter is typed from the binding's targetType, not the value's type. Only
                // the first call's targetType is used.
                this.parser.Params = new LambdaParameter[] {
                        new LambdaParameter() {
                            ParamType=targetType,
                            ParamName="param"}};
                this.func = this.parser.ParseExpression().Compile();
            }
            // For string targets the value is turned to text first, so it fits the string-typed
            // parameter. A null value throws here.
            if ((targetType == typeof(System.String))) {
                value = value.ToString();
            }
            return this.func.DynamicInvoke(value);
        }
        
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture) {
            throw new NotImplementedException();
        }
    }
}
