using System;

namespace WeltaRia.WarmStart
{
	///<summary>
	/// Helpers to work with TEnums marked as [Flag]
    /// https://stackoverflow.com/a/7244978
	///</summary>
    internal static class FlagExtensions
    {

		///<summary>
		/// All flags returns the aggregation of all the flags
		///</summary>
	    /// <typeparam name="TEnum">TEnum must be a Struct</typeparam>
		/// <param name="enum">The enum to create all flags for</param>
		/// <returns>The set of all flags in one Enum</returns>
	    public static TEnum AllFlags<TEnum>(this TEnum @enum) where TEnum : struct
        {
	        var enumType = typeof(TEnum);

	        long result = 0;
	        foreach (var enumValue in Enum.GetValues(enumType))
	        {
		        var value = (long)Convert.ChangeType(enumValue, TypeCode.Int64);
		        // The argument's value is ignored, and only members equal to 1 or even are kept.
		        // With members 0, 1, 2 and 4 the result is 7. An odd combined member such as 3 is
		        // skipped, but an even one such as 6 is still ORed in.
		        if (value == 1 || value % 2 == 0)
		        {
			        result |= value;
		        }
	        }
	        // The sum is built as a long, so every underlying integer type up to Int64 fits before
	        // it is converted back.
	        return (TEnum)Enum.ToObject(enumType, result);
        }
    }
}
