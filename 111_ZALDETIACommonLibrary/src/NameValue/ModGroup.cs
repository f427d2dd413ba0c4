/*
 * Splits one group's discount total across that group's price mods, and keeps the group's discount
 * entries, the per-mod shares and the group list price in step. Each share is the mod's value
 * times a single discount fraction, or an even split when the group's values sum to zero. Changes
 * to the discount total go through UpdateDiscounts, which rewrites the discount entries in place,
 * and then the shares in m_PMod2DiscAmt are refreshed. Split is the entry point: it cuts flat
 * price-mod and discount lists into one ModGroup per grouper key.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.NameValue;

/// <summary>
/// groups a bunch of price mods using a common group ( like a group of ag prices )
/// and a single discount applied against the group 
/// </summary>
public class ModGroup
{
    #region Properties

    /// <summary>
    /// Set when the group was built with no price mods and got the zero-valued "Adjustment"
    /// placeholder instead.
    /// </summary>
    private bool m_HasNoPriceMod;

    public bool HasNoPriceMod
    {
        get
        {
            return m_HasNoPriceMod;
        }
    }

    /// <summary>
    /// Becomes true once UpdateDiscounts has to add a custom discount entry because the group had
    /// none; nothing here resets it.
    /// </summary>
    private bool m_CreatedDiscount;

    public bool CreatedDiscount
    {
        get
        {
            return m_CreatedDiscount;
        }
    }

    /// <summary>
    /// Setting the fraction rescales the whole group: the discount total becomes fraction times
    /// list price, and each mod's share becomes its value times the fraction. With a zero list
    /// price, only the stored fraction changes.
    /// </summary>
    public double DiscountPercent
    {
        get
        {
            return m_dDiscountPercent;
        }
        set
        {
            m_dDiscountPercent = value;
            UpdatedDiscountPercent();
        }
    }

    public double ListPrice
    {
        get
        {
            return m_dGroupListPrice;
        }
    }

    #endregion

    #region public Data

    public clsNameValueVisibleList PriceMods;

    public clsNameValueVisibleList Discounts;

    /// <summary>
    /// The key this group was built under in Split; it is also stamped on the placeholder mod and
    /// on any created discount.
    /// </summary>
    public string Grouper;

    #endregion

    #region private data

    /// <summary>
    /// Each price mod's share of the group discount. GetDiscountAmount, GetDealerPrice and
    /// SetDiscountAmount read it, and asking for a mod that is not in the group throws
    /// KeyNotFoundException.
    /// </summary>
    private Dictionary<clsNameValueVisible, double> m_PMod2DiscAmt;

    /// <summary>
    /// Stored as a fraction, not a percentage: a 1000 discount on a 5000 list price gives 0.2.
    /// </summary>
    private double m_dDiscountPercent;

    /// <summary>
    /// Running sum of the price mod values, kept up to date by the constructor, RemovePriceMod and
    /// SetListPrice; changing a mod's ValueD outside this class leaves it stale.
    /// </summary>
    private double m_dGroupListPrice;

    #endregion

    #region .ctor
    /// <summary>
    /// takes a set of price mods and each one's discount amount in allocated discounts in the specified order
    /// </summary>
    public ModGroup(string Grouper, clsNameValueVisibleList PriceMods, clsNameValueVisibleList Discounts)
    {
        this.Grouper = Grouper;
        this.PriceMods = PriceMods;
        this.Discounts = Discounts;

        // A null discount list becomes an empty one, so Discounts.TotalAmount and Count are always
        // usable.
        if (Discounts == null)
        {
            this.Discounts = new clsNameValueVisibleList(1);
        }
        // The zero-valued placeholder keeps PriceMods non-empty, so a discount-only group still
        // has a mod to carry its discount.
        if (PriceMods == null || PriceMods.Count == 0)
        {
            this.PriceMods = new clsNameValueVisibleList(1);
            var pmod = new clsNameValueVisible("Adjustment", "0", true, false, false);
            pmod.Grouper = Grouper;
            this.PriceMods.Add(pmod);
            m_HasNoPriceMod = true;
        }
        else
        {
            m_HasNoPriceMod = false;
        }
        m_CreatedDiscount = false;

        m_dGroupListPrice = this.PriceMods.TotalAmount;
        m_PMod2DiscAmt = new Dictionary<clsNameValueVisible, double>(this.PriceMods.Count);

        // Only the shares are built here; the discount entries keep their loaded values, because
        // RebuildPricing does not call UpdateDiscounts.
        RebuildPricing( this.Discounts.TotalAmount );
    }

    #endregion

    #region Methods

    // removes a price mod from this group and takes its share out of the group discount.
    public void RemovePriceMod(clsNameValueVisible pmod)
    {
        // The share is read before the mod leaves the map, and the discount total drops by that
        // share. Example at 0.2: removing a 2000 mod (share 400) from a 5000 group with 1000
        // discount leaves 600 on 3000, still 0.2, and the other shares stay as they were.
        double oldDiscount = m_PMod2DiscAmt[pmod];
        UpdateDiscounts(this.Discounts.TotalAmount - oldDiscount);
        m_dGroupListPrice -= pmod.ValueD;        
        m_PMod2DiscAmt.Remove(pmod);
        this.PriceMods.Remove(pmod);
    }

    /// <summary>
    /// the total group discount must be set first and then each PriceMod is allocated
    /// its own discount from that total 
    /// </summary>
    /// <param name="GroupDiscAmt"></param>
    private void RebuildPricing(double GroupDiscAmt)
    {
        // Rebuilds every share from scratch. With a zero list price the total is split evenly,
        // e.g. 300 over three zero-valued mods gives 100 each, and the stored fraction is left as
        // it was. Otherwise the fraction is recomputed, e.g. 1000 / 5000 = 0.2, and a 2000 mod
        // gets 400.
        m_PMod2DiscAmt.Clear();
        if(m_dGroupListPrice==0)
        {
            double indivDiscount = GroupDiscAmt / PriceMods.Count;
            foreach(clsNameValueVisible pmod in this.PriceMods)
            {
                m_PMod2DiscAmt.Add(pmod, indivDiscount );
            }
        }else
        {
            m_dDiscountPercent = GroupDiscAmt / m_dGroupListPrice;
            foreach (clsNameValueVisible pmod in this.PriceMods)
            {
                double indivDiscount = pmod.ValueD * m_dDiscountPercent;
                m_PMod2DiscAmt.Add(pmod, indivDiscount );
            }
        }
    }

    public void SetListPrice(clsNameValueVisible pmod, double NewPrice)
    {
        // The first manual price change on a non-custom mod records its pre-change value as
        // OriginalValue; later changes keep that first original.
        if(!pmod.Custom && !pmod.Override)
        {
            pmod.Override = true;
            pmod.OriginalValue = pmod.Value;
            pmod.ModOverrideType = PriceModOverrideType.ManualOverride;
        }
        bool HadGroupPrice = (m_dGroupListPrice != 0);
        double OldValue = pmod.ValueD;
        pmod.ValueD = NewPrice;
        m_dGroupListPrice = m_dGroupListPrice - OldValue + NewPrice;
        bool HasPrice = (m_dGroupListPrice != 0);

        // In a priced group the fraction is kept. At 0.2, raising a 2000 mod to 3000 makes the
        // list 6000. SetDiscountAmount then gets 600 and sets DiscountPercent to 600 / 3000 = 0.2
        // again, so the group total becomes 1200.
        if(HadGroupPrice)
        {
            // just update the amount based on new list price;
            SetDiscountAmount( pmod, m_dDiscountPercent * NewPrice );
        }
        else if(HasPrice)
        {
            // Going from a zero to a nonzero list price spreads the existing discount total in
            // proportion to value; if the list price stays zero, nothing else changes.
            DiscountPercent = this.Discounts.TotalAmount / m_dGroupListPrice;            
            
        }
        return;
    }

    /// <summary>
    /// set how much discount is applied to each pricemod
    /// </summary>
    /// <param name="pmod"></param>
    /// <param name="NewAmt"></param>
    public void SetDiscountAmount(clsNameValueVisible pmod, double NewAmt )
    {        
        // Returns early only on an exact match with the stored share. When the list price and this
        // mod's value are both nonzero, one mod's new share resets the fraction for the whole
        // group: share 400 on 2000 raised to 600 gives 0.3, so a 5000 group's total becomes 1500.
        double OldAmt = m_PMod2DiscAmt[pmod];
        if(OldAmt==NewAmt)
        {
            return;
        }

        // if there is no existing pricing then we need to distribute evenly when a value is defined,
        // otherwise it ( the dealer price ) will just remain zero
        if(m_dGroupListPrice==0 || pmod.ValueD == 0)
        {
            // The new amount is folded into the group total, and RebuildPricing redistributes it:
            // evenly when the list price is zero, or by value otherwise, in which case a
            // zero-valued mod ends with a zero share.
            double unAdjGrCost = this.Discounts.TotalAmount - OldAmt + NewAmt;
            UpdateDiscounts( unAdjGrCost );
            RebuildPricing( unAdjGrCost );
        }else
        {
            // eg. discount amt = 400 ; pmod = 2000 ; newamt = 600
            DiscountPercent = NewAmt / pmod.ValueD; ;
        }
    }

    public double GetDiscountAmount(clsNameValueVisible pmod)
    {
        return m_PMod2DiscAmt[pmod];
    }

    /// <summary>
    /// return what the customer actually pays for a given pricemod in this group
    /// </summary>
    /// <param name="pmod"></param>
    /// <returns></returns>
    public double GetDealerPrice(clsNameValueVisible pmod)
    {
        // Value minus allocated share, e.g. 2000 - 400 = 1600.
        return pmod.ValueD - m_PMod2DiscAmt[pmod];
    }

    public void SetDealerAmount(clsNameValueVisible pmod, double NewAmt)
    {
        // Converts a target dealer price into a discount: a 2000 mod at dealer price 1500 asks for
        // a 500 share.
        SetDiscountAmount( pmod, pmod.ValueD - NewAmt );
    }

    private void UpdatedDiscountPercent()
    {
        // With no list price there is nothing to scale by, so only the stored fraction changes.
        if(m_dGroupListPrice==0)
        {
            return;
        }
        double NewAmt = m_dDiscountPercent * m_dGroupListPrice;
        UpdateDiscounts( NewAmt );
        foreach(clsNameValueVisible pmod in PriceMods )
        {
            m_PMod2DiscAmt[pmod] = pmod.ValueD * m_dDiscountPercent;
        }
    }

    private void UpdateDiscounts(double GroupDiscAmt)
    {
        // A custom discount is created only when a nonzero amount has nowhere to go, and it is
        // visible only if the group has a visible price mod. With no entries and a zero amount,
        // nothing is created and the loop below visits nothing.
        if (this.Discounts.Count == 0 && GroupDiscAmt != 0)
        {
            var disc = new clsNameValueVisible();
            disc.Name = Pricing.ModNameCustom(Grouper);
            disc.Custom = true;
            disc.ValueD = 0;
            disc.Visible = (this.PriceMods.SubsetVisible(true).Count != 0);
            disc.ModOverrideType = PriceModOverrideType.ManualOverride;
            disc.Grouper = Grouper;
            this.Discounts.Add(disc);
            m_CreatedDiscount = true;
        }

        // Splits the total evenly over the entries, e.g. 1200 over two discounts writes 600 to
        // each.
        double EachDisc = GroupDiscAmt / this.Discounts.Count;
        foreach (clsNameValueVisible disc in this.Discounts)
        {
            if (disc.ValueD != EachDisc)
            {
                // Before its first overwrite, a non-custom, non-overridden entry keeps its prior
                // value as OriginalValue and is marked a manual override.
                if(!disc.Custom && !disc.Override)
                {
                    disc.OriginalValue = disc.Value;
                    disc.Override = true;
                    disc.ModOverrideType = PriceModOverrideType.ManualOverride;
                }
                disc.ValueD = EachDisc;
            }
        }
    }

    public static Dictionary<string, ModGroup> Split(ArrayList PriceMods, ArrayList Discounts, out clsNameValueVisible OverrideDiscount)
    {
        // The ArrayLists are wrapped without cloning, so the groups hold the caller's items and
        // edits here change them.
        return Split( new clsNameValueVisibleList(PriceMods), new clsNameValueVisibleList(Discounts), out OverrideDiscount);
    }

    public static Dictionary<string, ModGroup> Split(clsNameValueVisibleList PriceMods, clsNameValueVisibleList Discounts, out clsNameValueVisible OverrideDiscount)
    {
        // The discount that Pricing.FindOverriddenDiscount returns is handed back through
        // OverrideDiscount and removed from a new list built from Discounts, not from the list
        // passed in, so it joins no group.
        OverrideDiscount = Pricing.FindOverriddenDiscount(Discounts);
        if (OverrideDiscount != null)
        {
            Discounts = new clsNameValueVisibleList(Discounts);
            Discounts.Remove(OverrideDiscount);
        }

        if (PriceMods.Count == 0 && Discounts.Count == 0)
        {
            return new Dictionary<string, ModGroup>(0);
        }

        Dictionary<string, clsNameValueVisibleList> PriceMods_ByGrouper = PriceMods.IndexByGroup();
        Dictionary<string, clsNameValueVisibleList> Discounts_ByGrouper = Discounts.IndexByGroup();

        var retVal = new Dictionary<string, ModGroup>(PriceMods_ByGrouper.Count);
        foreach (string key in PriceMods_ByGrouper.Keys)
        {
            clsNameValueVisibleList grouper_discs;
            // Matched discount groups are taken out of Discounts_ByGrouper, so only keys with
            // discounts but no price mods remain for the second loop, and no key is added twice.
            if (Discounts_ByGrouper.TryGetValue(key, out grouper_discs))
            {
                Discounts_ByGrouper.Remove(key);
            }
            var grp = new ModGroup( key, PriceMods_ByGrouper[key], grouper_discs );
            retVal.Add(key, grp);
        }
        // add the remaining discounts
        foreach (string key in Discounts_ByGrouper.Keys)
        {
            // Discount-only groups get the zero-valued placeholder mod, which carries their whole
            // discount.
            var grp = new ModGroup(key, null, Discounts_ByGrouper[key]);
            retVal.Add(key, grp);
        }

        return retVal;
    }

    #endregion
}
