/*
 * An IMultiValueConverter that compiles its Expression text into a delegate through LambdaParser
 * and then calls it with the bound values.
 */
namespace WeltaRia.DECGraphic {
    using System;
    using System.Windows.Data;
    using System.Linq.Expressions;
    using System.Windows;    

    internal class LambdaMultiValueConverter : System.Windows.Data.IMultiValueConverter {
        
        private LambdaParser parser;
        
        private System.Delegate func;

        public string Expression { get; set; }

        /// <summary>
        /// Compiled once, from the first call: one parameter per value, named param1, param2 and so
        /// on, each typed to the runtime type of its value.
        /// </summary>
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture) {
            // Both the parameter count and the parameter types are fixed by the first values
            // array. Later calls reuse that delegate, so they must supply matching values.
            if ((this.parser == null)) {
                this.parser = new LambdaParser(this.Expression, true);
                this.parser.Params = new LambdaParameter[values.Length];
                int i = 0;
                foreach (object value in values) {
                    this.parser.Params[i] = new LambdaParameter() {
                        ParamType=((value != null) ? value.GetType() : typeof(object)),
                        ParamName=("param" + (1 + i))};
                    i = (i + 1);
                }
                this.func = this.parser.ParseExpression().Compile();
            } 
            // The values array is spread as the delegate's arguments, one per parameter.
            return this.func.DynamicInvoke(values);
        }
        
        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture) {
            throw new NotImplementedException();
        }
    }
}
