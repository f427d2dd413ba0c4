using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	public static class CommonFunctions
	{
		/// <summary>
		/// Doubles each quote, as VB string literals need. A null or empty input is returned
		/// unchanged.
		/// </summary>
		public static string EscapeQuotesForVB(string input)
		{		
			if(input != null && input.Length > 0)
			{
				return input.Replace("\"", "\"\"");
			}
			return input;
		}

		/// <summary>
		/// Any value other than the four listed gets gray or white, depending on the flag.
		/// </summary>
		public static System.Drawing.Color GetBackgroundColorForStopType(StopTypeEnum StopType, bool UseGrayBackgroundIfNoStopType)
		{
			System.Drawing.Color col;
			if(StopType == StopTypeEnum.Stop)
				col = System.Drawing.Color.LemonChiffon;
			else if(StopType == StopTypeEnum.Alert)
				col = System.Drawing.Color.IndianRed;
			else if(StopType == StopTypeEnum.SoftStop)
				col = System.Drawing.Color.Orange;
			else if(StopType == StopTypeEnum.Required)
				col = System.Drawing.Color.LightGreen;
			else
			{
				if(UseGrayBackgroundIfNoStopType)
					col = System.Drawing.Color.FromArgb(225, 225, 225);
				else
					col = System.Drawing.Color.White;
			}
			return col;
		}

		/// <summary>
		/// Strictness order is Alert, SoftStop, Required, Stop, None, so the numeric value does not
		/// give the rank. The stricter member's own value is returned.
		/// </summary>
		public static int GetStricterStopType(int st1, int st2)
		{
			int StrictestStopType = 0;
			if(st1== (int)StopTypeEnum.Alert || st2== (int)StopTypeEnum.Alert)
				StrictestStopType = (int)StopTypeEnum.Alert;
			else if(st1== (int)StopTypeEnum.SoftStop || st2== (int)StopTypeEnum.SoftStop)
				StrictestStopType = (int)StopTypeEnum.SoftStop;
			else if(st1== (int)StopTypeEnum.Required || st2== (int)StopTypeEnum.Required)
				StrictestStopType = (int)StopTypeEnum.Required;
			else if(st1== (int)StopTypeEnum.Stop || st2== (int)StopTypeEnum.Stop)
				StrictestStopType = (int)StopTypeEnum.Stop;
			else
				StrictestStopType = 0;

			return StrictestStopType;
		}

		public static StopTypeEnum GetStricterStopType(StopTypeEnum st1, StopTypeEnum st2)
		{
			// The int overload can only return the five listed codes, so any other value collapses
			// to 0.
			return (StopTypeEnum)GetStricterStopType(Convert.ToInt32(st1),Convert.ToInt32(st2));
		}

		/// <summary>
		/// Method used for determining the value of the input string in inches.  This is mainly used
		/// during VSA operations when the BackendMeasurementType needs to be checked and the value of
		/// the input string needs to be factored in.
		/// </summary>
		public static float ParseFreeNumeric(string sAnswer, bool UOMConversion, bool ConvertDisplayType, 
													ManufacturerMeasurementTypes DisplayType, ManufacturerMeasurementTypes BackendType)
		{
			// Throws FormatException on null or empty input.
			float MyAnswer = 0f;			
			if(string.IsNullOrEmpty(sAnswer))
			{
				throw new FormatException("Input string was not in a correct format.");
			}
			
			// Millimetre input is converted to inches only when the backend is not millimetres and
			// UOMConversion is set. Fractional display input is converted to millimetres only when
			// the backend is millimetres. ConvertDisplayType is not used here.
			if(DisplayType == ManufacturerMeasurementTypes.Metric)
			{
				MyAnswer = float.Parse(sAnswer);									// takes care of decimal
				// If Backend is InchesDecimal we must perform the unit conversion at this time.  Otherwise, the conversion for ConvertDisplayType
				// will convert the measurement twice - not once per ParadigmPlus.Layout.cs documentation for ParseFreeNumeric.
				if(BackendType != ManufacturerMeasurementTypes.Metric && UOMConversion)
					MyAnswer = GeneralMath.ConvertMillimetersToInches(MyAnswer);
			}
			else if(DisplayType == ManufacturerMeasurementTypes.Imperial
				|| DisplayType == ManufacturerMeasurementTypes.ImperialFeet
				|| DisplayType == ManufacturerMeasurementTypes.ImperialInches)
			{
				NumberParser p = new NumberParser();
				MyAnswer = p.ParseToInches(sAnswer);							// takes care of fraction
				// If Backend is InchesDecimal we must perform the unit conversion at this time.  Otherwise, the conversion for ConvertDisplayType
				// will convert the measurement twice - not once per ParadigmPlus.Layout.cs documentation for ParseFreeNumeric.
				if(BackendType == ManufacturerMeasurementTypes.Metric && UOMConversion)
					MyAnswer = GeneralMath.ConvertInchesToMillimeters(MyAnswer);
			}
			else
			{
				// Any other display type throws.
				throw new NotSupportedException("Display measurement type " + DisplayType.ToString() + " is not supported.");
			}
			return MyAnswer;
		}

		/// <summary>
		/// Method for parsing a free response numeric that may or may not be successful.
		/// </summary>
		public static bool TryParseFreeNumeric(out float FloatAnswer, string sAnswer, bool UOMConversion, bool ConvertDisplayType, 
													ManufacturerMeasurementTypes DisplayType, ManufacturerMeasurementTypes BackendType)
		{
			// Catches every exception, including a NotSupportedException for the display type, and
			// reports false with 0.
			try
			{
				FloatAnswer = ParseFreeNumeric(sAnswer, UOMConversion, ConvertDisplayType, DisplayType, BackendType);
			}
			catch
			{
				FloatAnswer = 0f;
				return false;
			}

			return true;
		}

		/// <summary>
		/// Returns the tolerance in inches, for example Sixteen gives 0.0625. An unlisted
		/// tolerance gives 0.
		/// </summary>
		public static float GetTolerance( MeasurementTypesFractionTolerance FractionTolerance )
		{
			float flTolerance = 0f;
			switch(FractionTolerance)
			{
				case MeasurementTypesFractionTolerance.Eight:
					flTolerance = 0.125f;
					break;
				case MeasurementTypesFractionTolerance.Sixteen:
					flTolerance = 0.0625f;
					break;
				case MeasurementTypesFractionTolerance.ThirtyTwo:
					flTolerance = 0.03125f;
					break;
				case MeasurementTypesFractionTolerance.SixtyFour:
					flTolerance = 0.015625f;
					break;
			}
			return flTolerance;
		}

		#region Rounding Functions
		public static double RoundWithDirection(float Input, float Precision, int Dir)
		{
			return RoundWithDirection( Input, Precision, ((RoundingDirectionsApplication)Dir) );
		}

		/// <summary>
		/// Returns the input unchanged for None, a zero precision, NaN or infinity.
		/// </summary>
		public static float RoundWithDirection(float Input, float Precision, RoundingDirectionsApplication Dir)
		{
			if (Dir == RoundingDirectionsApplication.None || Precision == 0 || Single.IsNaN(Input) || Single.IsInfinity(Input))
				return Input;


			// Optimize rounding to the nearest power of 10.
			if (Dir == RoundingDirectionsApplication.Nearest && Precision <= 1 && Precision > 0)
			{			
				int precValue;
				
				// quick compare for precision - decimal is supposedly slow in management code, but precludes getting a bad double string
				
				if (Precision == 1)
				{
					precValue = 0;
				}
				else if (Precision == 0.1f)
				{
					precValue = 1;
				}
				else if (Precision == 0.01f)
				{
					precValue = 2;
				}
				else if (Precision == 0.001f)
				{
					precValue = 3;
				}
				else if (Precision == 0.0001f)
				{
					precValue = 4;
				}
				else if (Precision == .00001f)
				{
					precValue = 5;
				}
				else if (Precision == .000001f)
				{
					precValue = 6;
				}
				else
				{
					precValue = -1;
				}
				
				if (precValue >= 0)
				{
					return Convert.ToSingle(Math.Round(Convert.ToDecimal(Input), precValue));
				}
			}

			// Convert.ToInt64 rounds half to even. For example, 2.3 / 0.5 = 4.6 → 5 → 2.5; going
			// Down, 2.3 − 2.5 < 0, so the result is 2.0.
			float Answer = Input / Precision;
			long Temp;
			// If the quotient does not fit in a long, the input is returned unrounded.
			try
			{
				Temp = Convert.ToInt64(Answer);
			}
			catch( System.OverflowException )
			{
				return Input;
			}
			// An exact multiple of the precision is returned untouched.
			if( Answer == Convert.ToSingle(Temp) ) //was already a whole number
				return Input;

			float Retval = Temp * Precision;

			switch(Dir)
			{
				case RoundingDirectionsApplication.Up:
					// The difference is rounded to 5 places so that float noise does not push the
					// result a full step.
					if( Math.Round(Input - Retval, 5) > 0 ) //If after truncating we're still short, round up to the next full step
						Retval += Precision;
					break;
				case RoundingDirectionsApplication.Down:
					if( Math.Round(Input - Retval, 5) < 0 ) //If we're still over, round down to the next full step
						Retval -= Precision;
					break;
			}

			// Final rounding to 5 places removes binary error from Temp * Precision. It also means
			// a precision finer than 0.00001 is lost.
			return Convert.ToSingle( Math.Round(Convert.ToDecimal(Retval), 5 ) ); //The 5 indicates how many digits to round to.  1/100000 meh?
		}

		//Added 11/3/2004.  Ran into precision issues with the float backing on root slope.
		//The specific case was case 00028-00514 - row 2, column 10.  Bounding box of 54,.990-1" and
		//100.240-1" at a couple of corners.  That translates to a difference of .015 degrees between
		//column 5 and column 10.  The thing is, the root slope of the manufacturer bounding box has to be exact.
		//therefor:
		public static double RoundWithDirection(double Input, double Precision, int Dir)
		{
			return RoundWithDirection( Input, Precision, ((RoundingDirectionsApplication)Dir) );
		}

		/// <summary>
		/// Double counterpart of the float overload, with the same rules. The Nearest shortcut uses
		/// Math.Round on double with banker's rounding, not decimal.
		/// </summary>
		public static double RoundWithDirection(double Input, double Precision, RoundingDirectionsApplication Dir)
		{
			if (Dir == RoundingDirectionsApplication.None || Precision == 0 || Double.IsNaN(Input) || Double.IsInfinity(Input))
				return Input;


			// Optimize rounding to the nearest power of 10.
			if (Dir == RoundingDirectionsApplication.Nearest && Precision <= 1 && Precision > 0)
			{			
				int precValue;
				
				// quick compare for precision - decimal is supposedly slow in management code, but precludes getting a bad double string
				
				if (Precision == 1)
				{
					precValue = 0;
				}
				else if (Precision == 0.1)
				{
					precValue = 1;
				}
				else if (Precision == 0.01)
				{
					precValue = 2;
				}
				else if (Precision == 0.001)
				{
					precValue = 3;
				}
				else if (Precision == 0.0001)
				{
					precValue = 4;
				}
				else if (Precision == .00001)
				{
					precValue = 5;
				}
				else if (Precision == .000001)
				{
					precValue = 6;
				}
				else
				{
					precValue = -1;
				}



				if (precValue >= 0)
				{
					return Math.Round(Input, precValue);
				}
			}

			// Example: 10.07 at 0.05 going Up gives 201.4 → 201 → 10.05, still short by 0.02, so
			// the result is 10.10.
			double Answer = Input / Precision;
			long Temp;
			try
			{
				Temp = Convert.ToInt64(Answer);
			}
			catch( System.OverflowException )
			{
				return Input;
			}
			if( Answer == Convert.ToDouble(Temp) ) //was already a whole number
				return Input;

			double Retval = Temp * Precision;

			switch(Dir)
			{
				case RoundingDirectionsApplication.Up:
					if( Math.Round(Input - Retval, 5) > 0 ) //If after truncating we're still short, round up to the next full step
						Retval += Precision;
					break;
				case RoundingDirectionsApplication.Down:
					if( Math.Round(Input - Retval, 5) < 0 ) //If we're still over, round down to the next full step
						Retval -= Precision;
					break;
			}

			return Math.Round(Retval, 5 ); //The 5 indicates how many digits to round to.  1/100000 meh?
		}
		#endregion

	}

}
