using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Helper class for checking whether preconditions are met at the start of a method
    /// </summary>
    public static class PreConditionHelper
    {
        /// <summary>
        /// Checks if the given Object is null and throws the ArgumentNullException if so.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="objectToCheck"></param>
        /// <exception cref="ArgumentNullException"></exception>
        public static void ArgumentIsNull<T>(T objectToCheck) where T: class
        {
            // Throws without a parameter name; use the overload below when the name is known.
            if (objectToCheck == null)
            {
                throw new ArgumentNullException();
            }
        }


        /// <summary>
        /// Checks if the given object is null and throws the ArgumentNullException if so.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="objectToCheck"></param>
        /// <param name="parameterName"></param>
        /// <exception cref="ArgumentNullException"></exception>
        public static void ArgumentIsNull<T>(T objectToCheck, string parameterName) where T: class
        {
            if (objectToCheck == null)
            {
                throw new ArgumentNullException(parameterName);
            }
        }


        /// <summary>
        /// Checks if the given Int data is within the minValue and maxValue parameters provided
        /// Throws ArgumentOutOfRangeException if data is outside the range.
        /// </summary>
        /// <param name="dataToCheck"></param>
        /// <param name="parameterName"></param>
        /// <param name="minValue"></param>
        /// <param name="maxValue"></param>
        /// <exception cref="ArgumentOutOfRangeException"></exception>
        public static void ArgumentIsOutOfRange(int dataToCheck, string parameterName, int? minValue, int? maxValue)
        {
            // A null bound means no limit on that side; both bounds are inclusive, so min 1 and
            // max 10 accept 1 and 10.
            if (minValue != null)
            {
                if (dataToCheck < minValue)
                {
                    throw new ArgumentOutOfRangeException(parameterName);
                }
            }
            if (maxValue != null)
            {
                if (dataToCheck > maxValue)
                {
                    throw new ArgumentOutOfRangeException(parameterName);
                }
            }
        }


        /// <summary>
        /// Checks if the string is a non-empty string.
        /// Throws ArgumentNullException if not.
        /// </summary>
        /// <param name="stringToCheck"></param>
        /// <param name="parameterName"></param>
        /// <exception cref="ArgumentNullException"></exception>
        public static void ArgumentIfNullOrEmpty(string stringToCheck, string parameterName)
        {
           // An empty string is reported as ArgumentNullException, not ArgumentException.
           if (String.IsNullOrEmpty(stringToCheck))
           {
               throw new ArgumentNullException(parameterName);
           }
        }

        /// <summary>
        /// Checks if the string is a non-empty or non-whitespace string.
        /// Throws ArgumentNullException if not.
        /// </summary>
        /// <param name="stringToCheck"></param>
        /// <param name="parameterName"></param>
        /// <exception cref="ArgumentNullException"></exception>
        public static void ArgumentIfNullOrWhiteSpace(string stringToCheck, string parameterName)
        {
            // Whitespace-only text such as "  " is rejected as well, also with
            // ArgumentNullException.
            if (String.IsNullOrWhiteSpace(stringToCheck))
            {
                throw new ArgumentNullException(parameterName);
            }
        }
    }
}
