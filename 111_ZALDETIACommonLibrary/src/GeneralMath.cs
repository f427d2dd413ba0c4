using System;
using System.Text.RegularExpressions;
using System.Collections.Generic;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// GeneralMath contains a wide variety of functions that often provide rounding and decimal/fraction processes.
	/// </summary>
	public abstract class GeneralMath
	{
		/// <summary>
		/// Indicates the way that numbers are rounded.
		/// </summary>
		public enum RoundDirection
		{
			/// <summary>
			/// Round to the nearest number.
			/// </summary>
			Nearest = 0,
			/// <summary>
			/// Rounds down to the next lower number.
			/// </summary>
			Down,
			/// <summary>
			/// Rounds up to the next higher number.
			/// </summary>
			Up,
		    // Members the PK libraries name (appended).
		    rdDown = 8,
		    rdNearest = 9,
		    rdUp = 10
		}

		/// <summary>
		/// A string counts as a number only if it contains nothing but digits, dots and minus
		/// signs, has at most one dot and one minus, and ends in a digit.
		/// </summary>
		private static Regex m_oNotNumberPattern = new Regex(@"[^0-9.-]");
		private static Regex m_oTwoDotPattern = new Regex(@".*\..*\.");
		private static Regex m_oTwoMinusPattern = new Regex(@".*-.*-");

		/// <summary>
		/// Returns true if the string is a number; otherwise false.
		/// </summary>
		/// <param name="strNumber">The string to test.</param>
		/// <returns>True if the string is a number; otherwise false.</returns>
		public static bool IsNumber(string strNumber)
		{
			// Any character other than a digit, '.' or '-', or a second dot or minus, rejects the
			// string before the number pattern is tried.
			if (m_oNotNumberPattern.IsMatch(strNumber) ||
				m_oTwoDotPattern.IsMatch(strNumber) ||
				m_oTwoMinusPattern.IsMatch(strNumber))
			{
				return false;
			}
			else
			{
                // The number pattern is anchored only at the end, so "5-3" passes here while "5."
                // fails because it must end in a digit.
                return m_oNumberPattern.IsMatch(strNumber);
			}
		}   

        private static Regex m_oNumberPattern = new Regex(@"[-]?[0-9]*[.]?[0-9]+$");

        public static bool IsFloat(string sNumber)
        {
            float fNum = 0.0f;

            return (float.TryParse(sNumber, out fNum));
           
        }

        /// <summary>
        /// Returns the decimal digits most significant first, e.g. 305 gives [3, 0, 5]; 0 gives [0]
        /// and a negative input uses its absolute value.
        /// </summary>
        public static List<int> GetDigits(int input)
        {
            List<int> digits = new List<int>();
            // int.MinValue has no positive counterpart, so negating it leaves it negative and the
            // loop below runs only once.
            if (input < 0) input = 0 - input;
            do
            {
                int d = input % 10;
                digits.Add(d);
                input -= d;
                input /= 10;
            } while (input > 0);
            digits.Reverse();
            return digits;
        }

        /// <summary>
        /// Pads or cuts the text after the first '.' to exactly DecimalLength characters without
        /// rounding, e.g. "3.14159" with 3 gives "3.141" and "2.5" gives "2.500".
        /// </summary>
        public static string TruncateDecmial(string input, int DecimalLength)
        {
            string output = input;
            char zero = System.Convert.ToChar("0");
            int decIndex = 0;

            decIndex = output.IndexOf(".", 0);
            // A leading dot (index 0) or no dot leaves the input unchanged, so ".5" is never
            // padded.
            if (decIndex > 0)
            {
                string strNum; // the whole number portion
                string strDec; // just the decimal pieces

                strNum = output.Substring(0, decIndex);
                strDec = output.Substring(decIndex + 1);

                //add extra 0's to pad the decimal portion
                if (strDec.Length < DecimalLength)
                    strDec = strDec.PadRight(DecimalLength, zero);

                if (strDec.Length > DecimalLength)
                    strDec = strDec.Substring(0, DecimalLength);

                output = strNum + "." + strDec;
            }
            return output;
        }
		public static float ConvertInchesToMillimeters(float inches)
		{
			// Rounding to 8 places trims double noise from the product before it is narrowed to
			// float.
			return (float) Math.Round(inches * 25.4, 8);
		}

		public static float ConvertMillimetersToInches(float mm)
		{
			// This factor is 1/25.4, so 25.4 mm gives 1 inch.
			return (float) Math.Round(mm * .03937007874015750d, 8);
		}

		/// <summary>
		/// With ShowZero, a zero value that produced empty text is shown as "0" instead.
		/// </summary>
		public static string DoFrontEndConversion(bool bConvertValues, ManufacturerMeasurementTypes eBackendType, ManufacturerMeasurementTypes eDisplayType, bool bUOMConversion, float fTol, float fValue, bool ShowZero)
		{
			string sReturn = DoFrontEndConversion(bConvertValues, eBackendType, eDisplayType, bUOMConversion, fTol, fValue);
			if (ShowZero && String.IsNullOrEmpty(sReturn) && fValue==0f)
			{
				sReturn = "0";
			}
			return sReturn;
		}

		/// <summary>
		/// Converts a stored value for display; without both flags set the value is returned
		/// unchanged as round-trip text.
		/// </summary>
		public static string DoFrontEndConversion(bool bConvertValues, ManufacturerMeasurementTypes eBackendType, ManufacturerMeasurementTypes eDisplayType, bool bUOMConversion, float fTol, float fValue)
		{
			string sReturn;
			sReturn = fValue.ToString("R");
			if (bConvertValues & bUOMConversion)
			{
				float fResult;
				fResult = fValue;
				// Only a metric backend value is converted to inches here; an imperial backend
				// value is already in inches.
				if (eBackendType == ManufacturerMeasurementTypes.Metric)
				{
					fResult = ConvertMillimetersToInches(fResult);
					if (eDisplayType != ManufacturerMeasurementTypes.Metric)
					{
						// A zero tolerance would make the rounding step divide by zero, so it
						// becomes 1 (whole inches); a negative one is made positive.
						if (fTol == 0f)
						{
							fTol = 1f;
						}
						else if (fTol < 0)
						{
							fTol = (float) Math.Abs(fTol);

						}
                        // Fairness 0.5 gives ordinary half-up rounding to a multiple of fTol, e.g.
                        // 1.53 with 0.0625 gives 1.5.
                        fResult = Convert.ToSingle(RoundToNearest(Convert.ToDecimal(fResult), Convert.ToDecimal(fTol), 0.50m));
					}
				}
				switch (eDisplayType)
				{
					case ManufacturerMeasurementTypes.Imperial:
						sReturn = fResult.ToString("R");
						break;
					case ManufacturerMeasurementTypes.Metric:
						// A metric value shown as metric uses the untouched input, not the inch
						// value rounded above.
						if (eBackendType == ManufacturerMeasurementTypes.Metric)
						{
							fResult = fValue;
						}
						else
						{
							fResult = ConvertInchesToMillimeters(fResult);
						}
						sReturn = fResult.ToString("r");
						break;
					case ManufacturerMeasurementTypes.ImperialInches:
						// For inch fractions and feet-inches the tolerance is the fraction step
						// and rounding is always upward.
						sReturn = ConvertDecimalToFraction(fResult, fTol, RoundDirection.Up);
						break;
					case ManufacturerMeasurementTypes.ImperialFeet:
						sReturn = GetFeetInchesAndFraction(fResult, fTol, RoundDirection.Up);
						break;
				}
			}
			return sReturn;
		}

        /// <summary>
        /// Plain numbers are converted directly; feet/inch or fraction text is first parsed to
        /// inches and then converted like an inch value. Text that parses neither way is returned
        /// unchanged.
        /// </summary>
        public static string DoFrontEndConversion(bool bConvertValues, ManufacturerMeasurementTypes eBackendType, ManufacturerMeasurementTypes eDisplayType, bool bUOMConversion, float fTol, string sValue)
        {
            string sReturn;
            sReturn = sValue;

            if (bConvertValues & bUOMConversion)
            {
                float fValue=0.0f;

                if (float.TryParse(sValue, out fValue))
                {
                    sReturn = DoFrontEndConversion(bConvertValues, eBackendType, eDisplayType, bUOMConversion, fTol, fValue);
                }
                else if (IsNumberParsable(sValue))
                {
                    fValue = 0;
                    // ParseToInches throws FormatException when the text passes IsNumberParsable
                    // but not the fuller parser.
                    NumberParser np = new NumberParser();

                    fValue = np.ParseToInches(sValue);

                    sReturn = DoFrontEndConversion(bConvertValues, eBackendType, eDisplayType, bUOMConversion, fTol, fValue);
                }
                
            }

            return sReturn;
        }

        /// <summary>
        /// A quick check that text is a plain number or a single "a/b" once spaces and foot and
        /// inch marks are removed, e.g. "1 1/2\"" becomes "11/2" and passes.
        /// </summary>
        public static bool IsNumberParsable(string sNum)
        {
            bool bReturn=false;

            string sValue = sNum.Replace(" ", "");
            sValue = sValue.Replace("\"", "");
            sValue = sValue.Replace("'", "");

            // The slash test uses the original text, but the split uses the stripped text, so a
            // mixed number loses the space between whole and numerator.
            if (sNum.Contains("/"))
            {
                string[] arr = sValue.Split('/');

                if (arr.Length == 2 && IsFloat(arr[0]) && IsFloat(arr[1]))
                {
                    bReturn = true;
                }
            }
            else if (IsFloat(sValue))
            {
               bReturn = true;
            }
            

            return bReturn;
        }

        /// <summary>
        /// Try to parse as a fractional value.
        /// </summary>
        /// <example>
        /// text = "1 1/2" -> parsed = 1.5f
        /// text = "1-1/2" -> parsed= 1.5f
        /// text = "5/8" -> parsed = 0.625f
        /// text = "-5/8" -> parsed = -0.625f
        /// </example>
        /// <param name="text">string to parse.</param>
        /// <param name="parsed">output float result.</param>
        /// <returns>true if the parsing was successful; false if badly formed.</returns>
        public static bool TryConvertFractionToDecimal(string text, out float parsed)
        {
            float temp = 0;
            string whole = "";
            string numerator = "";
            string denominator = "";

            bool negative = false;
            float dNum = 0;
            float dDenom = 0;
            float dWhole = 0;

            parsed = 0f;
            if (String.IsNullOrWhiteSpace(text)) return false;

            // Parts that the pattern leaves empty stay zero, so "3/4" has whole 0 and only the
            // fraction is added.
            Match match = _oFractionToDecimal.Match(text.Trim().ToString());

            if (match.Success)
            {
                // The sign is applied after the whole and fraction are summed, so "-1 1/2" gives
                // -1.5 rather than -0.5.
                if (Convert.ToString(match.Groups["sign"]) == "-")
                {
                    negative = true;
                }
                whole = Convert.ToString(match.Groups["whole"]);
                if (whole.Length > 0)
                {
                    // int.Parse throws OverflowException when a digit group is longer than an int
                    // holds.
                    dWhole = int.Parse(whole);
                }

                numerator = Convert.ToString(match.Groups["numerator"]);
                if (numerator.Length > 0)
                {
                    dNum = int.Parse(numerator);
                }

                denominator = Convert.ToString(match.Groups["denominator"]);
                if (denominator.Length > 0)
                {
                    dDenom = int.Parse(denominator);
                }

                temp = dWhole;
                if (numerator.Length > 0 && denominator.Length > 0)
                {
                    temp = temp + (dNum / dDenom);
                }
                if (negative)
                {
                    temp = (-temp);
                }
                
                parsed = temp;
                return true;
            }
            return false;
        }
        
        /// <summary>
        /// Parses given fractional text and returns as decimal value.
        /// </summary>
        /// <example>
        /// text = "1 1/2" -> 1.5f
        /// text = "1-1/2" -> 1.5f
        /// text = "5/8"   -> 0.625f
        /// </example>
        /// <param name="text">Text to parse.</param>
        /// <returns></returns>
        public static float ConvertFractionToDecimal(string text)
        {
            // A failed parse leaves parsed at 0, so bad text and "0" return the same value.
            float parsed;
            TryConvertFractionToDecimal(text, out parsed);
            return parsed;
        }

        /// <summary>
        /// Parses given fractional text and returns as decimal value.
        /// </summary>
        /// <example>
        /// text = "1 1/2" -> 1.5f
        /// text = "1-1/2" -> 1.5f
        /// text = "5/8"   -> 0.625f
        /// </example>
        /// <param name="text">Text to parse.</param>
        /// <param name="tolerance"> Value to remain even and divisible</param>
        /// <param name="rounding">Rounding desired</param>
        /// <returns></returns>
        public static float ConvertFractionToDecimal(string text, float tolerance, RoundDirection rounding)
        {
            // Parses first, then snaps to a multiple of tolerance, e.g. "1 5/16" with 0.125 Up
            // gives 1.375.
            return Round(ConvertFractionToDecimal(text), tolerance, rounding);
        }
        /// <summary>
        /// Rounds to the tolerance, then builds text such as "2 3/8"; an exact whole number returns
        /// just "2", and a value below one returns just the fraction, e.g. "3/8".
        /// </summary>
        public static string ConvertDecimalToFraction(float Decimal, float Tolerance, RoundDirection rounding = RoundDirection.Nearest)
        {
            // Floats are used throughout: mixing float and double conversions could make the split after the decimal place
            // come out short by .000XX, most often with values such as 144.00001.

            if (float.IsInfinity(Decimal) || float.IsNaN(Decimal))
            {
                return Decimal.ToString();
            }
            // Rounding happens before the zero-tolerance default below, so Round treats a zero
            // tolerance as 1 while the fraction step uses 1/16.
            Decimal = Round(Decimal, Tolerance, rounding);
            if (float.IsInfinity(Decimal) || float.IsNaN(Decimal))
            {
                return Decimal.ToString();
            }

            float dNum = 0; 
            float dDenom = 0;
            string whole = "";
            string decimals = "";
            bool negative = false;
            System.Globalization.CultureInfo MyCulture = new System.Globalization.CultureInfo("en-US");
            string sReturn = "";

            // The en-US culture keeps '.' as the separator so the decimal pattern matches
            // regardless of the machine culture.
            Match match = _oDecimal.Match(Decimal.ToString("R", MyCulture));

            // A zero tolerance gives sixteenths here, e.g. 0.0625 makes a denominator of 16.
            if (Tolerance == 0) { Tolerance = 0.0625f; }
            if (match.Success)
            {
                //Determine if number is negative
                if (Convert.ToString(match.Groups["negative"]).Length > 0)
                {
                    negative = true;
                }
                // Extract whole number
                whole = Convert.ToString(match.Groups["whole"]);
                if (whole.Length > 0)
                {
                    // For the whole part, dNum holds the whole number, not a numerator; dDenom
                    // below holds the fractional part, not a denominator.
                    dNum = Convert.ToSingle(whole);
                }
                else
                {
                    whole = "0";
                    dNum = 0;
                }
                // Extract decimals
                decimals = Convert.ToString(match.Groups["decimal"]);
                if (decimals.Length > 0)
                {
                    decimals = "." + decimals;
                    dDenom = float.Parse(decimals, MyCulture);
                }
                else
                {
                    dDenom = 0;
                }
                // Build return string
                if (dNum != 0 || decimals.Length == 0)
                {
                    sReturn = whole;
                }
                if (decimals.Length > 0)
                {
                    if (!(dDenom == 0))
                    {
                        int multInt = 0;
                        int decimalNumerator = 0;
                        string decRet = "";

                        // Set multiplier to produce numerator
                        multInt = (int)((float)1 / Convert.ToDouble(Tolerance.ToString()));

                        // Calculate decimalNumerator
                        float fDecNumerator = dDenom * multInt;
                        // Casting truncates toward zero, so the exact-match check below catches
                        // values already on a tolerance step.
                        int iDecNumerator = (int)fDecNumerator;
                        if (Math.Abs(fDecNumerator - iDecNumerator) == 0)
                        {
                            decimalNumerator = iDecNumerator;
                        }
                        else
                        {
                            switch (rounding)
                            {
                                case RoundDirection.Nearest:

                                    // This compares the fractional part of the scaled value
                                    // against 0.5.
                                    if (fDecNumerator - iDecNumerator >= .5)
                                    {
                                        if (iDecNumerator > fDecNumerator)
                                        {
                                            decimalNumerator = iDecNumerator;
                                        }
                                        else
                                        {
                                            decimalNumerator = iDecNumerator + 1; //round up
                                        }
                                    }
                                    else
                                    {
                                        if (iDecNumerator < fDecNumerator)
                                        {
                                            decimalNumerator = iDecNumerator;
                                        }
                                        else
                                        {
                                            // Here iDecNumerator equals fDecNumerator only in the
                                            // exact case handled above, so this branch is
                                            // unreachable in practice.
                                            decimalNumerator = iDecNumerator - 1;
                                        }
                                    }
                                    break;
                                case RoundDirection.Up:
                                    if (iDecNumerator > fDecNumerator)
                                    {
                                        decimalNumerator = iDecNumerator;
                                    }
                                    else
                                    {
                                        decimalNumerator = iDecNumerator + 1;
                                    }
                                    break;
                                case RoundDirection.Down:
                                    if (iDecNumerator < fDecNumerator)
                                    {
                                        decimalNumerator = iDecNumerator;
                                    }
                                    else
                                    {
                                        decimalNumerator = iDecNumerator - 1;
                                    }
                                    break;
                            }

                            
                            
                        }

                    
                        // If multInt and decNumerator have a common factor reduce to lowerst terms.
                        int divisor = GreatestCommonDivisor(decimalNumerator, multInt);
                        decimalNumerator = decimalNumerator / divisor;
                        multInt = multInt / divisor;
                        if (decimalNumerator > 0 && multInt > 0)
                        {
                            // A fraction that reached a whole step, e.g. 16/16, carries into the
                            // whole number instead of showing "1/1".
                            if (decimalNumerator == multInt)
                            {
                                dNum = dNum + 1;
                                sReturn = dNum.ToString();
                            }
                            else
                            {
                                decRet = decimalNumerator.ToString() + "/" + multInt.ToString();
                            }
                        }
                        
                        // Build return string
                        if (decRet.Length > 0)
                        {
                            sReturn = sReturn + " " + decRet;
                        }

                    }
                }
                
                
            }
            else
            {
                // Scientific notation such as "1E-05" from the round-trip format does not match
                // the decimal pattern and ends up here.
                throw new Exception("NAN: " + Decimal.ToString());
            }
            // The sign goes in front of the whole text, so -1.5 with 0.5 gives "-1 1/2".
            if (negative)
            {
                sReturn = "-" + sReturn;
            }
            return sReturn;
            
        }

        // Using Euclidian algorithm to find greatest common divisor
        public static int GreatestCommonDivisor(int Num1, int Num2)
        {
            if (Num2 == 0) { return Num1; }
            return GreatestCommonDivisor(Num2, Num1 % Num2);
        }

        /// <summary>
        /// Rounds the specified OrigValue to the nearest value, based on the tolerance.
        /// 
        /// For example: 
        /// 
        /// RoundDouble(2.05, 0.1, RoundDirection.Nearest) == 2.0
        /// RoundDouble(2.05, 0.1, RoundDirection.Up) == 2.1
        /// RoundDouble(2.05, 0.1, RoundDirection.Down) == 2.0
        /// 
        /// </summary>
        /// <param name="OrigValue">The value that is going to be rounded.</param>
        /// <param name="Tolerance">The value to return, should only return multiples of this value.</param>
        /// <param name="Rounding">Whether to round to the nearest, up or down for this Tolerance</param>
        /// <returns></returns>
        [Obsolete("Replaced by RoundToNearest - use that instead if possible. See unit tests for example usage")]
        public static double RoundDouble(double OrigValue, float Tolerance, RoundDirection Rounding)
        {
            if (Tolerance == 0)
            {
                Tolerance = 1;
            }
            else if (Tolerance < 0)
            {
                Tolerance = (float)Math.Abs(Tolerance);
            }

            // Works in units of the tolerance: 2.05 / 0.1 = 20.5, which is then floored or raised
            // and scaled back.
            double ReturnVal = OrigValue / Tolerance;
            double fraction = Math.Abs(ReturnVal - (int)ReturnVal);
            switch (Rounding)
            {
                case RoundDirection.Up:
                    ReturnVal = Math.Ceiling(ReturnVal);
                    break;
                case RoundDirection.Down:
                    ReturnVal = Math.Floor(ReturnVal);
                    break;
                case RoundDirection.Nearest:
                    if (fraction < .5)
                        ReturnVal = Math.Truncate(ReturnVal);
                    else
                        ReturnVal = Math.Truncate(ReturnVal) + Math.Sign(ReturnVal);
                    break;
            } 
            ReturnVal *= Tolerance;
            return ReturnVal;

        }
        [Obsolete("Replaced by RoundToNearest - use that instead if possible. See unit tests for example usage")]
        public static double RoundDouble(double OrigValue, double Tolerance, RoundDirection Rounding)
        {
            // A negative tolerance is cast to float before the double assignment, so its precision
            // drops to float.
            if (Tolerance == 0)
            {
                Tolerance = 1;
            }
            else if (Tolerance < 0)
            {
                Tolerance = (float)Math.Abs(Tolerance);
            }

            double ReturnVal = OrigValue / Tolerance;
            double fraction = Math.Abs(ReturnVal - (int)ReturnVal);
            switch (Rounding)
            {
                case RoundDirection.Up:
                    ReturnVal = Math.Ceiling(ReturnVal);
                    break;
                case RoundDirection.Down:
                    ReturnVal = Math.Floor(ReturnVal);
                    break;
                case RoundDirection.Nearest:
                    if (fraction < .5)
                        ReturnVal = Math.Truncate(ReturnVal);
                    else
                        ReturnVal = Math.Truncate(ReturnVal) + Math.Sign(ReturnVal);
                    break;
            }
            ReturnVal *= Tolerance;
            return ReturnVal;

        }

    
        /// <summary>
        /// Rounds the decimal <paramref name="amountToRound"/> to the nearest whole number that is perfectly divisible by <paramref name="nearstOf"/>, with some <paramref name="fairness"/> in deciding exactly where the rounding boundary lies.
        /// </summary>
        /// <param name="amountToRound">What to round.</param>
        /// <param name="nearstOf">
        /// What perfect divisor you want the rounded result to be. 
        /// 
        /// Set this to 1 to round to whole numbers. 
        /// Set this to 0.01 to round to the nearest cent (if your math is in dollars).
        /// Set this to 0.0625 to round a number in inches to the nearest 1/16 of an inch.
        /// 
        /// For whole feet, just use: "RoundToNearest(amountToRound, 12, 0.5m);"
        /// </param>
        /// <param name="fairness">
        /// This is crazy hard to describe. 
        /// 
        /// 0.25 is 'upward, fairer rounding'. 0.75 is 'downward, less fair rounding'. 0.5 is 'perfectly fair rounding'.
        /// 
        /// In most cases, 0.5 is what you want. Read on if that is not the case.
        /// 
        /// You can use .25 to "round" typical math to the nearest half. It reduces the chance that a decimal at exactly the x.50 fails to round up correctly.
        /// 
        /// You can use .75 to "round" typical math to the nearest wole number. It reduces the chance that a decimal at exactly the x.50 fails to round *down* correctly.
        /// 
        /// This is functionality only exists to accommodate two things. 
        /// 1- Vendors who have dimensions that need special rounding. Typically use 0.45-.75 in those cases.
        /// 2- The old ZALDETIA "fuzzy matching" for dimensions, which did "Round the dimension to the nearest 1/16".
        /// 
        /// The rub is that if you're matching things that coming from one computer, there is no value or purpose for rounding the precision of the numbers.
        /// Likewise, when something is being built from a single dimension, the fact that they're rounded to 1/16 is irrelevant.
        /// 
        /// This would be used only when mapping across likely networked computers—such as in ZALDETIA.CommonLibrary.Matching.GlassMatching.FitToTolerance
        /// </param>
        /// <returns></returns>
        public static decimal RoundToNearest(decimal amountToRound, decimal nearstOf, decimal fairness)
        {
            if (nearstOf == 0m)
            {
                throw new ArgumentException("nearstOf cannot be zero. Use 1 if you wish to round to the nearest whole number.");
            }
            if (fairness < 0m)
            {
                throw new ArgumentException("fairness cannot be less than zero.");
            }
            if (fairness >= 1m)
            {
                throw new ArgumentException("fairness must be less than 1.");
            }

            // Adding fairness before flooring sets the cut-off: with fairness 0.5, 2.5 steps
            // rounds to 3 and 2.49 to 2; with 0.25, the value rounds up from 2.75.
            return Math.Floor(amountToRound / nearstOf + fairness) * nearstOf;
    }


        /// <summary>
        /// Rounds the specified OrigValue to the nearest value, based on the tolerance.
        /// 
        /// For example: 
        /// 
        /// Round(2.05f, 0.1f, RoundDirection.Nearest) == 2.0
        /// Round(2.05f, 0.1f, RoundDirection.Up) == 2.1
        /// Round(2.05f, 0.1f, RoundDirection.Down) == 2.0
        /// 
        /// </summary>
        /// <param name="OrigValue">The value that is going to be rounded.</param>
        /// <param name="Tolerance">The value to return, should only return multiples of this value.</param>
        /// <param name="Rounding">Whether to round to the nearest, up or down for this Tolerance</param>
        /// <returns></returns>
        public static float Round(float OrigValue, float Tolerance, RoundDirection Rounding)
        {
            if (Tolerance == 0)
            {
                Tolerance = 1;
            }
            else if (Tolerance < 0)
            {
                Tolerance = (float)Math.Abs(Tolerance);
            }

            float ReturnVal = OrigValue / Tolerance;
            float fraction = (float)Math.Abs(ReturnVal - (int)ReturnVal);

            // A value within 1/10000 of a step is treated as already on it, so float noise such as
            // 1.00001 does not push Up to the next step.
            if (fraction < .0001f)
                Rounding = RoundDirection.Nearest;

            switch (Rounding)
            {
                case RoundDirection.Up:
                    ReturnVal = (float)Math.Ceiling(ReturnVal);
                    break;
                case RoundDirection.Down:
                    ReturnVal = (float)Math.Floor(ReturnVal);
                    break;
                case RoundDirection.Nearest:
                    // At exactly half a step, Nearest rounds up in magnitude, so -2.5 steps gives
                    // -3.
                    if (fraction < .5)
                        ReturnVal = (float)Math.Truncate(ReturnVal);
                    else
                        ReturnVal = (float)(Math.Truncate(ReturnVal) + Math.Sign(ReturnVal));
                    break;
            }
            ReturnVal *= Tolerance;
            return ReturnVal;
        }

    
        /// <summary>
        /// Formats inches as feet, inches and fraction, e.g. 30.5 with 0.25 gives "2' 6 1/2\"".
        /// </summary>
        public static string GetFeetInchesAndFraction(float origvalin, float Tolerance, RoundDirection RoundDirection = RoundDirection.Nearest)
        {

            int inches;
            int feet;
            string fraction;

            // Values beyond int.MaxValue cannot be split into whole inches
            if (origvalin > int.MaxValue)
            {
                return "";
            }

            inches = (int)origvalin;

            fraction = ConvertDecimalToFraction(origvalin - inches, Tolerance, RoundDirection).ToString().Trim();
            // A fraction that rounded up to a whole inch adds to the inches before the split into
            // feet, so 11.99 gives "1' 0\"".
            if (fraction == "1")
            {
                fraction = "";
                inches++;
            }
            else if (fraction != "")
            {
                fraction = " " + fraction;
            }
            feet = inches / 12;
            inches = inches % 12;
            if (fraction == " 0") { fraction = ""; }

            return feet.ToString() + "' " + inches.ToString() + fraction + "\"";
        }

        public static string FormatPhoneNumber(string PhoneNumber)
        {
            // format phone numbers

            if (PhoneNumber == null)
            {
                PhoneNumber = "";
            }
            else if (PhoneNumber.Length == 10)
            {
                PhoneNumber = "(" + PhoneNumber.Substring(0, 3) + ")"
                    + PhoneNumber.Substring(3, 3) + "-"
                    + PhoneNumber.Substring(6, 4);
            }
            else if (PhoneNumber.Length == 14)
            {
                // The last four digits hold an extension
                string sPhoneNumber = PhoneNumber.Substring(10, 4);
                PhoneNumber = "(" + PhoneNumber.Substring(0, 3) + ")"
                    + PhoneNumber.Substring(3, 3) + "-"
                    + PhoneNumber.Substring(6, 4);


                // An extension of "0000" means none, so only a nonzero extension is appended.
                if (!sPhoneNumber.EndsWith("0000"))
                {
                    PhoneNumber += "x" + sPhoneNumber;
                }

            }

            return PhoneNumber;
        }

        public static string FormatCurrencyValue(double Currency)
        {
            // format currency values
            return Currency.ToString("###,###,###.00");
        }

      
        public static bool EqualWithinFiveDecimals(float LeftVal, float RightVal)
        {
            const float sngPrecision = 0.00001f;
            // Differences of at most 0.00001 count as equal.
            return (Math.Abs(LeftVal - RightVal) <= sngPrecision);
        } 

        public static bool EqualWithinFiveDecimals(double LeftVal, double RightVal)
        {
            const double sngPrecision = 0.00001;
            return (Math.Abs(LeftVal - RightVal) <= sngPrecision);
        }

        public static bool EqualWithinTolerance(float LeftVal, float RightVal, float Precision)
        {
            float sngPrecision = Precision;
            return (Math.Abs(LeftVal - RightVal) <= sngPrecision);
        }

        public static bool EqualWithinTolerance(double LeftVal, double RightVal, double Precision)
        {
        double sngPrecision = Precision;
        return (Math.Abs(LeftVal - RightVal) <= sngPrecision);
        }


     public static bool GreaterThanOrEqualWithinFiveDecimals(float LeftVal, float RightVal)
        {
            return (LeftVal >= RightVal || EqualWithinFiveDecimals(LeftVal, RightVal));
        }

        public static bool GreaterThanOrEqualWithinFiveDecimals(double LeftVal, double RightVal)
        {
            return (LeftVal >= RightVal || EqualWithinFiveDecimals(LeftVal, RightVal));
        }

        public static bool LessThanOrEqualWithinFiveDecimals(float LeftVal, float RightVal)
        {
            return (LeftVal <= RightVal || EqualWithinFiveDecimals(LeftVal, RightVal));
        }

        public static bool LessThanOrEqualWithinFiveDecimals(double LeftVal, double RightVal)
        {
            return (LeftVal <= RightVal || EqualWithinFiveDecimals(LeftVal, RightVal));
        }

        public static bool LessThanOrEqualWithinTolerance(float LeftVal, float RightVal, float Precision)
        {
            return (LeftVal <= RightVal || EqualWithinTolerance(LeftVal, RightVal, Precision));
        }

        public static bool LessThanOrEqualWithinTolerance(double LeftVal, double RightVal, double Precision)
        {
            return (LeftVal <= RightVal || EqualWithinTolerance(LeftVal, RightVal, Precision));
        }


        public static bool GreaterThanOrEqualWithinTolerance(float LeftVal, float RightVal, float Precision)
        {
            return ( LeftVal >= RightVal || EqualWithinTolerance(LeftVal, RightVal, Precision) );
        }

        public static bool GreaterThanOrEqualWithinTolerance(double LeftVal, double RightVal, double Precision)
        {
             return ( LeftVal >= RightVal || EqualWithinTolerance(LeftVal, RightVal, Precision));
        }

 
        public static bool RangesOverlap(float Range1Start, float Range1End, float Range2Start, float Range2End)
        {
            return RangesOverlap(Range1Start, Range1End, Range2Start, Range2End, 0.00001f);
        }

        /// <summary>
        /// Ranges may be given in either order, and ends that touch within Precision count as
        /// overlapping.
        /// </summary>
        public static bool RangesOverlap(float Range1Start, float Range1End, float Range2Start, float Range2End, float Precision)
        {
            //If both ranges are the same point they overlap
            if (EqualWithinTolerance(Range1Start, Range1End, Precision) && EqualWithinTolerance(Range2Start, Range2End, Precision) && EqualWithinTolerance(Range1Start, Range2Start, Precision))
            {
                return true;
            }
            //Two different points do not overlap
            if (EqualWithinTolerance(Range1Start, Range1End, Precision) && EqualWithinTolerance(Range2Start, Range2End, Precision))
            {
                return false;
            }

            //Sort so that range1Start is first and range2Start is second
            //To make range comparision easier
            float Range1SortedStart=float.NaN;
            float Range1SortedEnd=float.NaN;

            if (Range1Start < Range1End)
            {
                Range1SortedStart = Range1Start;
                Range1SortedEnd = Range1End;
            }
            else
            {
                Range1SortedStart = Range1End;
                Range1SortedEnd = Range1Start;
            }
            float Range2SortedStart = float.NaN;
            float Range2SortedEnd = float.NaN;

            if (Range2Start < Range2End)
            {
                Range2SortedStart = Range2Start;
                Range2SortedEnd = Range2End;
            }
            else
            {
                Range2SortedStart = Range2End;
                Range2SortedEnd = Range2Start;
            }
            // After this swap Range1 starts first, so only Range2's position relative to Range1's
            // end is tested.
            if (Range2SortedStart < Range1SortedStart )
            {
                float hold = Range1SortedStart;
                float sngHold = Range1SortedEnd;

                Range1SortedStart = Range2SortedStart;
                Range1SortedEnd = Range2SortedEnd;

                Range2SortedStart = hold;
                Range2SortedEnd = sngHold;

            }

            //Range2 ends within Range1, then overlap
            if (Range2SortedEnd < Range1SortedEnd + Precision)
            {
                return true;
            }
            //Range 2 start smaller than Range1 End
            if (Range2SortedStart < Range1SortedEnd - Precision)
            {
                return true;
            }
            return false;
        }

        public static bool RangesOverlap(double Range1Start, double Range1End, double Range2Start, double Range2End)
        {
            return RangesOverlap(Range1Start, Range1End, Range2Start, Range2End, 0.00001);
        }

        public static bool RangesOverlap(double Range1Start, double Range1End, double Range2Start, double Range2End, double Precision)
        {
            //If both ranges are the same point they overlap
            if (EqualWithinTolerance(Range1Start, Range1End, Precision) && EqualWithinTolerance(Range2Start, Range2End, Precision) && EqualWithinTolerance(Range1Start, Range2Start, Precision))
            {
                return true;
            }
            //Two different points do not overlap
            if (EqualWithinTolerance(Range1Start, Range1End, Precision) && EqualWithinTolerance(Range2Start, Range2End, Precision))
            {
                return false;
            }

            //Sort so that range1Start is first and range2Start is second
            //To make range comparision easier
            double Range1SortedStart = double.NaN;
            double Range1SortedEnd = double.NaN;

            if (Range1Start < Range1End)
            {
                Range1SortedStart = Range1Start;
                Range1SortedEnd = Range1End;
            }
            else
            {
                Range1SortedStart = Range1End;
                Range1SortedEnd = Range1Start;
            }
            double Range2SortedStart = double.NaN;
            double Range2SortedEnd=double.NaN;

            if (Range2Start < Range2End)
            {
                Range2SortedStart = Range2Start;
                Range2SortedEnd = Range2End;
            }
            else
            {
                Range2SortedStart = Range2End;
                Range2SortedEnd = Range2Start;
            }
            if (Range2SortedStart < Range1SortedStart)
            {
                double hold = Range1SortedStart;
                double dblHold = Range1SortedEnd;

                Range1SortedStart = Range2SortedStart;
                Range1SortedEnd = Range2SortedEnd;

                Range2SortedStart = hold;
                Range2SortedEnd = dblHold;

            }

            //Range2 ends within Range1, then overlap
            if (Range2SortedEnd < Range1SortedEnd + Precision)
            {
                return true;
            }
            //Range 2 start smaller than Range1 End
            if (Range2SortedStart < Range1SortedEnd - Precision)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Splits text such as "48 X 36" on 'X' and converts each side; DrawingTolerance is the
        /// fraction denominator, so 64 gives 1/64 steps.
        /// </summary>
        public static string MeasurementConversion(string dimension, string SourceMeasurementType, string DestinationMeasurementType, int DrawingTolerance)
        {
            string sResult = null;
            string sReturnDimensionString = null;



            if (string.IsNullOrEmpty(dimension)) { return string.Empty; }
            float nDimension;
            string nToken;
            string[] n = (dimension.ToUpper().Split('X'));
            for (int tokenIndex = 0; tokenIndex < n.Length; tokenIndex++)
            {
                string s = n[tokenIndex];
                nToken = s.Trim(' ');
                sResult = nToken;
                if (!(String.IsNullOrEmpty(SourceMeasurementType)))
                {
                    try
                    {
                        // Feet-inch or fraction text such as 4' 3 1/2" is turned into plain inches
                        // first, here 51.5; without a closing '"' Substring throws and the token
                        // is returned unchanged.
                        if (nToken.IndexOf("'") > 0 || nToken.IndexOf("/") > 0)
                        {
                            if (nToken.IndexOf("'") > 0)
                            {
                                nDimension = float.Parse(nToken.Substring(0, nToken.IndexOf("'")));
                            }
                            else
                            {
                                nDimension = 0;
                            }
                            nToken = nToken.Substring(nToken.IndexOf("'") + 1, nToken.IndexOf("\"") - (nToken.IndexOf("'") + 1)).Trim(' ');
                            string[] It = nToken.Split(' ');
                            float It2;
                            if (nToken.IndexOf("/") > 0)
                            {
                                if (nToken.IndexOf(" ") > 0)
                                {
                                    It2 = float.Parse(It[0]);
                                    string[] It3 = It[1].Split('/');
                                    float It4 = float.Parse(It3[0]) / Convert.ToInt32(It3[1]);
                                    It2 = It2 + It4;
                                }
                                else
                                {
                                    It2 = 0;
                                    string[] It3 = nToken.Split('/');
                                    float It4 = float.Parse(It3[0]) / Convert.ToInt32(It3[1]);
                                    It2 = It2 + It4;
                                }
                            }
                            else
                            {
                                It2 = float.Parse(It[0]);
                            }
                            float Iwork = nDimension * 12 + It2;
                            nToken = Iwork.ToString();
                        }

                        // Removes every character that is neither a digit nor the decimal
                        // separator, including a minus sign, and restarts the scan after each
                        // removal.
                        for (int i = 0; nToken.Length > i; i++)
                        {
                            if (!char.IsNumber(nToken, i) && (nToken.Substring(i, 1).LastIndexOf(NumberFormatInfo.CurrentInfo.NumberDecimalSeparator) != 0))
                            {
                                nToken = nToken.Replace(nToken.Substring(i, 1), "");
                                i = 0;
                            }
                        }
                        if (SourceMeasurementType == "Metric")
                        {

                            float imperialequalvalue = ConvertMillimetersToInches(float.Parse(nToken));
                            switch (DestinationMeasurementType)
                            {
                                case "Metric":
                                    // Rounded up to whole millimeters
                                    sResult = Math.Ceiling(float.Parse(nToken)).ToString() + " mm";
                                    break;
                                case "Imperial":
                                    sResult = imperialequalvalue.ToString() + "\"";
                                    break;
                                case "ImperialFeet":

                                    sResult = GetFeetInchesAndFraction(imperialequalvalue, ((1f / (float)DrawingTolerance)), RoundDirection.Nearest);
                                    break;
                                case "ImperialInches":
                                    sResult = (ConvertDecimalToFraction(imperialequalvalue, (1f / (float)DrawingTolerance), RoundDirection.Nearest)) + "\"";
                                    break;
                                default:
                                    sResult = nToken.ToString() + "\"";
                                    break;
                            }
                        }
                        else
                        {
                            switch (DestinationMeasurementType)
                            {
                                // Rounded up to whole millimeters
                                case "Metric":
                                    sResult = Math.Ceiling(ConvertInchesToMillimeters(float.Parse(nToken))).ToString() + " mm";
                                    break;
                                case "Imperial":
                                    sResult = nToken.ToString() + "\"";
                                    break;
                                case "ImperialFeet":
                                    sResult = GetFeetInchesAndFraction(float.Parse(nToken), ((1f / (float)DrawingTolerance)), RoundDirection.Nearest);
                                    break;
                                case "ImperialInches":
                                    sResult = (ConvertDecimalToFraction(float.Parse(nToken), (1f / (float)DrawingTolerance), RoundDirection.Nearest)) + "\"";
                                    break;
                                default:
                                    sResult = nToken.ToString() + "\"";
                                    break;
                            }
                        }
                    }
                    catch
                    {
                        //If we receive a value that cannot be parsed to a float, we should just return the original and do no conversion
                        sResult = nToken;
                    }
                }
                // Split is repeated on each pass; every token except the last is followed by " X
                // ".
                if ((dimension.ToUpper().Split('X').Length > 1) && dimension.ToUpper().Split('X').Length != (tokenIndex + 1))
                {
                    sReturnDimensionString = sReturnDimensionString + sResult + " X ";
                }
                else if (dimension.ToUpper().Split('X').Length == (tokenIndex + 1))
                {
                    int Index = 0;
                    string UOM = string.Empty;
                    // The last letter other than 'X' in the original text is appended as the unit
                    // after the final token.
                    while (dimension.Length > Index)
                    {
                        if (char.IsLetter(dimension, Index) && (dimension.ToUpper().Substring(Index, 1) != "X"))
                        {
                            UOM = dimension.Substring(Index, 1);
                        }
                        Index++;
                    }
                    sReturnDimensionString = sReturnDimensionString + sResult + UOM;
                }
                else
                {
                    sReturnDimensionString = sReturnDimensionString + sResult;
                }
            }



            return sReturnDimensionString;
        }

        public static string MeasurementConversion(string dimension, string SourceMeasurementType, string DestinationMeasurementType)
        {
            // Uses 1/64-inch steps for fractions.
            return MeasurementConversion(dimension, SourceMeasurementType, DestinationMeasurementType, 64);
        }

        #region Fraction Patterns

        // Example match is: -1 3/4 where
        // sign = "-"
        // whole = "1"
        // numerator = "3"
        // denominator = "4"
        private static Regex _oFractionToDecimal = new Regex(@"^\s*(?<sign>[-|+]?)((?<whole>[0-9]+)(?<junk>[-]|\s+))?(?<numerator>[0-9]+)/[0]*(?<denominator>[1-9][0-9]*)\s*$");

        // Example match is: 5 where
        // negative = ""
        // whole = '5'
        // decimal = ""
        // Example match is: 5.55 where
        // negative = ""
        // whole = '5'
        // decimal = '55'
        // Example match is: 5. where
        // negative = ""
        // whole = '5'
        // decimal = ""
        // Example match is: 0 where
        // negative == ""
        // whole == '0'
        // decimal == ""
        // Example match is: -2.5 where
        // negative == '-'
        // whole == '2'
        // decimal == '5'
        private static Regex _oDecimal = new Regex(@"(^(?<negative>[-]?)(?<whole>[0]|[1-9]*[0-9]*)[.]?(?<decimal>[0-9]*)$)");

        #endregion
    }
}
