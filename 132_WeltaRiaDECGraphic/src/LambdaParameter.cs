/*
 * Holds the name and type of one lambda parameter for LambdaParser.
 */
namespace WeltaRia.DECGraphic {
    using System;
    
    public class LambdaParameter {

        public Type ParamType { get; set; }

        public string ParamName { get; set; }
    }
}
