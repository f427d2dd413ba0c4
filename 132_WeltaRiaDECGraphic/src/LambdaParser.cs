/*
 * Turns expression text and a list of LambdaParameter entries into a LambdaExpression, using
 * System.Linq.Dynamic. Params must be set before ParseExpression is called. The caller compiles
 * the result.
 */
namespace WeltaRia.DECGraphic {
    using System;
    using System.Linq.Expressions;
    using DynamicExpression = System.Linq.Dynamic.DynamicExpression;
    
    public class LambdaParser {

        private string expression;

        public LambdaParameter[] Params { get; set; }
        
        public string Expression {
            get {
                return this.expression;
            }
            set {
                // Every "$" becomes a double quote, so the text $on$ reaches the parser as "on", a
                // string literal.
                this.expression = value.Replace("$", "\"");
            }
        }

        public bool HasReturnValue { get; private set; }

        public LambdaParser(string expression, bool hasReturnValue) {
            this.Expression = expression;
            this.HasReturnValue = hasReturnValue;
        }

        public LambdaExpression ParseExpression() {
            // Params being null makes this line throw.
            var parameters = new ParameterExpression[this.Params.Length];
            for (int i = 0; (i < parameters.Length); i = (i + 1)) {
                parameters[i] = System.Linq.Expressions.Expression.Parameter(this.Params[i].ParamType, this.Params[i].ParamName);
            }
            // With HasReturnValue set, the result type is forced to object. With it unset, null
            // lets the parser keep the expression's own type.
            return DynamicExpression.ParseLambda(parameters, (HasReturnValue ? typeof(object) : null), this.Expression, null);
        }
    }
}
