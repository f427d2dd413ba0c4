namespace ZALDETIA.TELDATORDesigner.Controls
{
    /// <summary>
    /// The null tests the designer's controls write as calls on the value.
    /// </summary>
    public static class ObjectExtensions
    {
        public static bool IsNull(this object Value)
        {
            return Value == null;
        }

        public static bool IsNotNull(this object Value)
        {
            return Value != null;
        }
    }
}
