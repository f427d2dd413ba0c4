/*
 * Holds one item's data as public fields, covering identity, price, units, tax flag, image and
 * optional length limits with rounding; the constructor sets only ReasonCodeID.
 */
using System;
using System.Drawing;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.NonConfiguredParts
{
	public class NonConfigItem
	{
		public Guid ID;
		public string ItemNumber;
		public string Description;
		public float Price;
		public string UOM;
        public string ExtraData;
		public string Class;
		public bool QuantityCanHaveDecimal;
		public bool CanHaveLength;
		public float Length;
		public float MinLength;
		public float MaxLength;
		public bool CanRoundLength;
		public UnitOfMeasurement LengthUOM;
		public RoundingTypes RoundingType;
		public Guid DiscountID;
		public bool Taxable;
		public Bitmap Image;
        public int ReasonCodeID;

        public NonConfigItem()
		{
			// Every other field keeps its type default (empty Guids, zero floats, false, null).
			ReasonCodeID = -1;
		}
	}
}
