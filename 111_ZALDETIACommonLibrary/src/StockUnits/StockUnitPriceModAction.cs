using System;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary.StockUnits
{
	public class StockUnitPriceModAction
	{
		public int ID { get; set; }
		public string ModName { get; set; }
		public int ModOrder { get; set; }
		public StockUnitPriceModActions Action { get; set; }
		public float ActionAmount { get; set; }

		//Client flag for checking for updated data.
		public bool Dirty { get; set; }

		public void ApplyAction(clsNameValueVisible Mod)
		{
			double returnAmount = ApplyAction(Mod.ValueD);
			// The modifier is only updated when the result differs beyond five decimals, so
			// OriginalValue keeps its text when nothing really changed.
			if (!GeneralMath.EqualWithinFiveDecimals(returnAmount, Mod.ValueD))
			{
				Mod.ValueD = returnAmount;
				Mod.OriginalValue = returnAmount.ToString();
			}
		}// end of ApplyAction( clsNameValueVisible Mod )

		/// <summary>
		/// An action value outside the three handled cases returns the input unchanged.
		/// </summary>
		public float ApplyAction(float CurrentValue)
		{
			switch (this.Action)
			{
				case StockUnitPriceModActions.SetTo:
					CurrentValue = ActionAmount;
					break;
				case StockUnitPriceModActions.IncreaseBy:
					CurrentValue += ActionAmount;
					break;
				case StockUnitPriceModActions.MultiplyBy:
					CurrentValue *= ActionAmount;
					break;
			}// end of switch - Action

			return CurrentValue;
		}// end of ApplyAction( float CurrentValue )

		public double ApplyAction(double CurrentValue)
		{
			switch (this.Action)
			{
				case StockUnitPriceModActions.SetTo:
					// The float amount widens to double here, so SetTo gives the float value, e.g.
					// 0.1f becomes about 0.100000001.
					CurrentValue = ActionAmount;
					break;
				case StockUnitPriceModActions.IncreaseBy:
					CurrentValue += ActionAmount;
					break;
				case StockUnitPriceModActions.MultiplyBy:
					CurrentValue *= ActionAmount;
					break;
			}// end of switch - Action

			return CurrentValue;
		}// end of ApplyAction( double CurrentValue )
	}//end of class StockUnitPriceModAction       
}
