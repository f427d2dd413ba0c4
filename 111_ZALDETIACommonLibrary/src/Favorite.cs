// Favorite: a line item a user keeps, with the size its picture is drawn at (ImageHelpers draws its line item; 121
// saves and loads the user's favorites; 106 keeps them in the local Favorites table).
using System;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    public class Favorite
    {
        [System.Xml.Serialization.XmlIgnore]
        public clsLineItemMaster LineItemMaster { get; set; }
        /// <summary>
        /// The line item in its own XML, as the favorite's serialization carries it.
        /// </summary>
        public string LineItemMasterSerialization
        {
            get { return LineItemMaster == null ? null : LineItemMaster.GetSerialization(); }
            set
            {
                LineItemMaster = null;
                if (!string.IsNullOrEmpty(value))
                {
                    System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                    doc.LoadXml(value);
                    LineItemMaster = new clsLineItemMaster();
                    LineItemMaster.LoadSerialization(doc.DocumentElement);
                }
            }
        }
        public int ImageWidth { get; set; }
        public int ImageHeight { get; set; }
        public int FavoriteID { get; set; }
        public Guid UserID { get; set; }
        public Guid ClientID { get; set; }
        public string ClientName { get; set; }
        public int BrandID { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public DateTime LastUpdatedDate { get; set; }
        public string UnitConfigHashCode { get; set; }
        public int UnitConfigHashCheckDigit { get; set; }
        public string UnitDrawingHashCode { get; set; }
        public int UnitDrawingHashCheckDigit { get; set; }
        public FavoriteActions UserAction { get; set; }

        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }

        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadInto(xml, this);
        }

        /// <summary>The same favorite in its own objects (its line item too): editing it leaves this one as it is.</summary>
        public Favorite Clone()
        {
            Favorite favorite = new Favorite();
            favorite.LoadSerialization(GetSerialization());
            return favorite;
        }

        /// <summary>A new favorite with this one's content: saved, it is stored as a favorite of its own (no FavoriteID yet).</summary>
        public Favorite Copy()
        {
            Favorite favorite = Clone();
            favorite.FavoriteID = 0;
            return favorite;
        }

        /// <summary>After its line item was configured again: the drawing hash the favorite keeps follows the line item, dated now.</summary>
        public void UpdateFavorite()
        {
            if (LineItemMaster != null)
            {
                UnitDrawingHashCode = LineItemMaster.UnitDrawingHashCode;
                UnitDrawingHashCheckDigit = LineItemMaster.UnitDrawingHashCheckDigit;
            }
            LastUpdatedDate = DateTime.Now;
        }

        /// <summary>The favorite's tags as stored (Favorites.Tags); null when it has none.</summary>
        public string Tags { get; set; }
    }
}
