using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// A parameter type with only a test factory here; everything else comes from
    /// ADrawingParametricParameter.
    /// </summary>
    public class DrawingParametricParameter : ADrawingParametricParameter
    {
        #region Static Methods
        #region Testing Related
        /// <summary>
        /// Generates a basic test DrawingParametricParameter object
        /// </summary>
        /// <param name="NewID">The ID to assign the object</param>
        /// <param name="NewName">The name to assign the object</param>
        /// <returns>A basic DrawinParametricParameter object.</returns>
        [Obsolete("Used for testing purposes only.")]
        public static DrawingParametricParameter GenerateTestObject(int NewID, string NewName)
        {
            DrawingParametricParameter NewParameter = new DrawingParametricParameter();
            NewParameter.ID = NewID;
            NewParameter.Name = NewName;
            // Test objects always get the string value type, so any test that needs a numeric
            // parameter has to set ValueType itself.
            NewParameter.ValueType = ParametricParameterValueTypes.StringValue;
            return NewParameter;
        }
        #endregion
        #endregion
    }
}
