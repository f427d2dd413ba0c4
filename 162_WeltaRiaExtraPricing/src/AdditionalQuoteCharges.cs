/*
 * Wraps a custom charge calculator that is built by reflection from an assembly and class name,
 * and merges its results into a quote's setup charges. The constructor creates the calculator,
 * runs its Initialize once, and records success in IsLoaded. CalculateCharges asks the calculator
 * for charges by the quote's user number. It first drops every custom charge the user has not
 * edited, then adds a charge for each returned ID the quote lacks. Each charge definition is read
 * through the data access object, and the method reports whether the list changed.
 */
using System;
using System.Reflection;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ExtraPricing
{
    public class AdditionalQuoteCharges
    {
        /// <summary>
        /// Set only when CreateInstance succeeds, and used only while m_bLoaded is true.
        /// </summary>
        private WeltaRia.ExtraPricing.QuoteCharges.AQuoteCharges m_oCustomQuoteCharges = null;
        private Boolean m_bLoaded = false;
        private ARemoteDataAccessSQL m_rDA = null;

        public AdditionalQuoteCharges(String AssemblyName, String ClassName, ARemoteDataAccessSQL oDA)
        {
            m_rDA = oDA;
            m_bLoaded = false;
            // If no instance can be created, IsLoaded stays false and CalculateCharges becomes a
            // no-op returning false.
            Assembly extraPricingAssembly = Assembly.Load(AssemblyName);
            if (extraPricingAssembly != null)
            {
                m_oCustomQuoteCharges = (WeltaRia.ExtraPricing.QuoteCharges.AQuoteCharges)extraPricingAssembly.CreateInstance(ClassName, true);
                if (m_oCustomQuoteCharges != null)
                {
                    m_oCustomQuoteCharges.Initialize();
                    m_bLoaded = true;
                }
            }
        }

        public Boolean IsLoaded
        {
            get { return m_bLoaded; }
        }

        public Boolean CalculateCharges(ref clsQuotation oQuote)
        {
            Boolean bChanged = false;
            
            if (m_bLoaded)
            {
                CustomSetupChargeList oCustomChargeList = new CustomSetupChargeList();
                oCustomChargeList = m_oCustomQuoteCharges.CalculateCharges(oQuote.UserQuoteNumber);
                // A null result leaves the quote untouched. An empty list still removes every
                // unedited custom charge.
                if (oCustomChargeList != null)
                {
                    //remove any charges that are no longer valid
                    for (int index = oQuote.SetupCharges.Count - 1; index >= 0; index--)
                    {
                        // Int32.MinValue marks a charge not tied to a custom definition, so those
                        // and user-edited charges survive. Looping backwards keeps the indices not
                        // yet visited valid as RemoveAt shifts later items.
                        if (oQuote.SetupCharges[index].CustomSetupChargeID != Int32.MinValue && !oQuote.SetupCharges[index].CustomSetupChargeEdited)
                        {
                            oQuote.SetupCharges.RemoveAt(index);
                            bChanged = true;
                        }
                    }
                    for (int index = 0; index < oCustomChargeList.Count; index++)
                    {
                        // Skips IDs the quote already holds, such as an edited charge kept above.
                        // For example, with edited ID 5 kept and IDs 5 and 7 returned, only 7 is
                        // added.
                        if (!oQuote.SetupCharges.HasCustomCharge(oCustomChargeList[index].ID))
                        {
                            SetupCharge customSetupCharge = CustomSetupChargeToSetupCharge(oCustomChargeList[index].ID);
                            // Null when the definition is missing, inactive, deleted or
                            // freight-per-pound, so that ID is silently skipped.
                            if (customSetupCharge != null)
                            {
                                // Prices returned by the calculator replace the stored ones copied
                                // by the helper, and the customer price starts equal to the list
                                // price.
                                customSetupCharge.DealerPrice = oCustomChargeList[index].DealerPrice;
                                customSetupCharge.ListPrice = oCustomChargeList[index].ListPrice;
                                customSetupCharge.CustomerPrice = customSetupCharge.ListPrice;
                                oQuote.SetupCharges.Add(customSetupCharge);
                                bChanged = true;
                            }
                        }
                    }
                }
            }
            return bChanged;
        }
        private SetupCharge CustomSetupChargeToSetupCharge(Int32 iCustomSetupChargeID)
        {
            SetupCharge newSetupCharge = null;
            CustomSetupCharge newCustomSetupCharge = m_rDA.GetCustomSetupCharge(iCustomSetupChargeID);

            if (newCustomSetupCharge != null && newCustomSetupCharge.Active && !newCustomSetupCharge.Deleted && newCustomSetupCharge.CustomSetupChargeType != CustomSetupChargeType.FreightPerPound)
            {
                newSetupCharge = new SetupCharge();
                newSetupCharge.ListPrice = newCustomSetupCharge.ListPrice;
                newSetupCharge.DealerPrice = newCustomSetupCharge.DealerPrice;
                newSetupCharge.Description = newCustomSetupCharge.Description;
                newSetupCharge.Name = newCustomSetupCharge.Name;
                newSetupCharge.Custom = true;
                newSetupCharge.CustomSetupChargeID = newCustomSetupCharge.ID;
                // The stored type is not copied, and the type is always Other. The edited flag
                // starts false, so the next recalculation may remove this charge again.
                newSetupCharge.CustomSetupChargeType = CustomSetupChargeType.Other;
                newSetupCharge.CustomSetupChargeEdited = false;
                newSetupCharge.DealerTaxable = newCustomSetupCharge.DealerTaxable;
            }
            return newSetupCharge;
        }
    }
}
