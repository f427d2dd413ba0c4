// DiscountInfo (QuoteSaveContainer (ClientInformationPassedToConfigurator for DiscountInfo) writes and reads it inside its
// own XML and binary forms): a discount handed to the configurator with the client information (121 builds them from client and promotion discounts);
// its ID, name and value are those of the name/value pair it is (084 and 003 hand DiscountInfoList and clsNamefValueList to each other);
// 106 and 121 tell where it comes from and give its token, promotion and buckets.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class DiscountInfo : NameValue.clsNamefValue
    {
        /// <summary>Where the discount comes from.</summary>
        public enum DiscountSourceEnum
        {
            user,
            Client,
            ClientShip,
            Promotion,
            Quote,
            PromotionDiscount = Promotion,
            ClientShipping = ClientShip,
            // Members the PK libraries name (appended).
            DefaultDiscounts = 5, TargetedDiscounts
        }

        public DiscountInfo()
        {
        }

        /// <summary>The name/value pair's discount, from the given source.</summary>
        public DiscountInfo(NameValue.clsNamefValue discount, DiscountSourceEnum source) : base(discount.Name, discount.Value, discount.ID)
        {
            Source = source;
        }

        public DiscountSourceEnum Source { get; set; }
        public string Token { get; set; }
        /// <summary>The promotion the discount came with (Source Promotion).</summary>
        public int PromotionID { get; set; }
        public DiscountBucketList Buckets { get; set; }
    }
}
