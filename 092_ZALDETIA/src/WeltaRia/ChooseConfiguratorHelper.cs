/*
 * Builds the list of configurator choices shown to the current user for a quote. The constructor
 * stores the application object, programming points, configurator list and quote, and checks once
 * whether a localization folder exists for the thread's culture. GetConfiguratorsForUser runs each
 * configurator through nested gates: a per-assembly hide right, the custom line item right,
 * exclusion of gift card and credit card types, a service-order quote check, and an optional
 * programming-point filter. Product configurators expand into one choice per brand from
 * LoadBrandList that passes both the configurator's brand binding and the user's allowed brands,
 * plus optional secondary and stock unit choices. Every other type that passes yields a single
 * choice.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class ChooseConfiguratorHelper
    {
        private clsApplicationObject m_oAppObject;
        private AProgrammingPoints m_oProgrammingPoints;
        private ConfiguratorStructList m_alConfigurators;
        private clsQuotation m_oQuote;
        /// <summary>
        /// Computed once in the constructor, so a culture change after construction is not picked
        /// up; it only controls whether resource strings replace display names.
        /// </summary>
        private bool m_bHasLocalization;

        public ChooseConfiguratorHelper(clsApplicationObject oAppObject, AProgrammingPoints oPP, ConfiguratorStructList alConfigurators, clsQuotation oQuote)
        {
            this.m_oAppObject = oAppObject;
            this.m_oProgrammingPoints = oPP;
            this.m_alConfigurators = alConfigurators;
            this.m_oQuote = oQuote;
            // The path is relative, so it resolves against the process's current directory; for
            // culture "fr-CA" the check is for "Localizations\fr-CA".
            this.m_bHasLocalization = Directory.Exists(@"Localizations\" + Thread.CurrentThread.CurrentCulture.Name);
        }

        /// <summary>
        /// bQuoteView only affects non-product configurators, where it lets manual line and
        /// measurement input types through.
        /// </summary>
        public ConfiguratorChoiceList GetConfiguratorsForUser(bool bQuoteView)
        {
            ConfiguratorChoiceList oConfigList = new ConfiguratorChoiceList();

            for (int i = 0; i < this.m_alConfigurators.Count; i++)
            {
                ConfiguratorStruct oCS = this.m_alConfigurators[i];

                // The right name is built from the assembly name without ".dll" plus the type
                // number; for assembly "Foo.dll" and type 3 the check is "HideFooType3", and
                // holding that right hides the configurator.
                if (!this.m_oAppObject.User.ValidateSecurity("Hide" + oCS.AssemblyName.Replace(".dll", "").Trim() + "Type" + oCS.ConfiguratorType.ToString()))
                {
                    // Custom line item configurators need the CustomLineItem right; every other
                    // type passes this gate.
                    if ((ConfiguratorTypes)oCS.ConfiguratorType != ConfiguratorTypes.CustomLineItem || this.m_oAppObject.User.ValidateSecurity("CustomLineItem"))
                    {
                        // Gift card and credit card configurators are never offered here.
                        if ((ConfiguratorTypes)oCS.ConfiguratorType != ConfiguratorTypes.GiftCardItems && (ConfiguratorTypes)oCS.ConfiguratorType != ConfiguratorTypes.CreditCardItems)
                        {
                            // A service order configurator appears only when there is a quote
                            // whose child type is ServiceOrder and whose service type is not
                            // Measurement.
                            if ((ConfiguratorTypes)oCS.ConfiguratorType != ConfiguratorTypes.ServiceOrder || (this.m_oQuote != null && this.m_oQuote.ChildType == ChildQuoteTypes.ServiceOrder && this.m_oQuote.ServiceType != ServiceTypes.Measurement))
                            {
                                // With no programming points there is no extra filtering;
                                // otherwise the hook can veto each configurator.
                                if (this.m_oProgrammingPoints == null || this.m_oProgrammingPoints.FilterConfiguratorSelection(this.m_oQuote, this.m_oAppObject, oCS))
                                {
                                    if ((ConfiguratorTypes)oCS.ConfiguratorType == ConfiguratorTypes.Product)
                                    {
                                        // Guid.Empty is passed as the client when there is no
                                        // quote.
                                        Guid gClientID = Guid.Empty;
                                        if (this.m_oQuote != null)
                                        {
                                            gClientID = this.m_oQuote.ClientID;
                                        }
                                        // A null result means no brand restriction, as the
                                        // bIsAllowed checks below show.
                                        List<int> oBrandsAllowed = this.m_oAppObject.DataAccess.GetBrandsAllowed(this.m_oAppObject.AppConfig.BrandFilter, this.m_oAppObject.User.UserID, gClientID, true);
                                        BrandList oBrandList = LoadBrandList(oCS);
                                        foreach (Brand oBrand in oBrandList)
                                        {
                                            // bClientAccess is true when the configurator has no
                                            // brand binding, the brand is the default (-1), or the
                                            // brand is in the configurator's own list.
                                            bool bClientAccess = false;
                                            //-- If the configurator is not bound to any brand we shall add to the choicel list.
                                            if (oCS.BrandIDs.Count == 0)
                                            {
                                                bClientAccess = true;
                                            }
                                            //-- The default brand is always added to the choice list.
                                            else if (oBrand.BrandID == -1)
                                            {
                                                bClientAccess = true;
                                            }
                                            else if (oCS.BrandIDs.Contains(oBrand.BrandID))
                                            {
                                                bClientAccess = true;
                                            }
                                            // bIsAllowed is true when there is no restriction
                                            // list, for the default brand only if the list has at
                                            // least one entry, or when the brand is listed. With
                                            // an empty list, every brand, the default included, is
                                            // rejected, so no brand choices are added.
                                            bool bIsAllowed = false;
                                            if (oBrandsAllowed == null)
                                            {
                                                bIsAllowed = true;
                                            }
                                            else if (oBrand.BrandID == -1 && oBrandsAllowed.Count > 0)
                                            {
                                                bIsAllowed = true;
                                            }
                                            else if (oBrandsAllowed.Contains(oBrand.BrandID))
                                            {
                                                bIsAllowed = true;
                                            }

                                            if (bClientAccess && bIsAllowed)
                                            {
                                                ConfiguratorChoice oChoice = new ConfiguratorChoice(oBrand.DisplayName);
                                                oChoice.ConfiguratorID = oCS.ConfiguratorID;
                                                oChoice.BrandID = oBrand.BrandID;
                                                oChoice.ClassToLoad = ConfiguratorClasses.Primary;
                                                // Only the default brand gets the WindowAndDoor
                                                // resource name, and only when a localization folder
                                                // was found.
                                                if (oBrand.BrandID == -1 && m_bHasLocalization)
                                                {
                                                    oChoice.DisplayName = CallParadigmResources.Strings.WindowAndDoor;
                                                }
                                                oConfigList.Add(oChoice);
                                            }
                                        }

                                        // At most one secondary choice is added per product
                                        // configurator, with BrandID 0 and the Secondary class,
                                        // whatever the brand results were.
                                        if (oCS.SecondaryConfiguratorName.Length > 0)
                                        {
                                            ConfiguratorChoice oChoice2 = new ConfiguratorChoice(oCS.SecondaryConfiguratorName);
                                            oChoice2.ConfiguratorID = oCS.ConfiguratorID;
                                            oChoice2.BrandID = 0;
                                            oChoice2.ClassToLoad = ConfiguratorClasses.Secondary;
                                            oConfigList.Add(oChoice2);
                                        }

                                        // The stock unit choice is added for users with
                                        // CanUseStockUnits, independently of how many brand
                                        // choices were added.
                                        if (this.m_oAppObject.User.ValidateSecurity("CanUseStockUnits"))
                                        {
                                            ConfiguratorChoice oChoice3 = new ConfiguratorChoice(string.Format(CallParadigmResources.Strings.StockUnits, this.m_oAppObject.AppConfig.SystemNameStockUnit.ToTitleCase()));
                                            oChoice3.ConfiguratorID = oCS.ConfiguratorID;
                                            oChoice3.BrandID = 0;
                                            oChoice3.ClassToLoad = ConfiguratorClasses.Primary;
                                            oChoice3.OCT = OtherConfigurationTechnologies.StockUnit;
                                            oConfigList.Add(oChoice3);
                                        }
                                    }
                                    else if (this.m_oAppObject.User.Manufacturer || bQuoteView || (this.m_oQuote != null && !this.m_oQuote.WasBooked && !this.m_oQuote.StartedAsPO) || ((ConfiguratorTypes)oCS.ConfiguratorType != ConfiguratorTypes.ManualLineType && (ConfiguratorTypes)oCS.ConfiguratorType != ConfiguratorTypes.TLC_Measurement_Data_Input))
                                    {
                                        // Reached only when the condition above holds: manual line
                                        // and measurement input types need a manufacturer user,
                                        // the quote view, or a quote not booked and not started as
                                        // a purchase order; other types always pass.
                                        ConfiguratorChoice oChoice4 = new ConfiguratorChoice(oCS.ConfiguratorName);
                                        oChoice4.ConfiguratorID = oCS.ConfiguratorID;
                                        oChoice4.BrandID = 0;
                                        oChoice4.ClassToLoad = ConfiguratorClasses.Primary;
                                        // Only these four types get localized names; any other
                                        // type keeps ConfiguratorName.
                                        if (this.m_bHasLocalization)
                                        {
                                            switch ((ConfiguratorTypes)oCS.ConfiguratorType)
                                            {
                                                case ConfiguratorTypes.ManualLineType:
                                                    oChoice4.DisplayName = CallParadigmResources.Strings.ManualLine;
                                                    break;
                                                case ConfiguratorTypes.CustomLineItem:
                                                    oChoice4.DisplayName = CallParadigmResources.Strings.CustomLineItem;
                                                    break;
                                                case ConfiguratorTypes.Part:
                                                    oChoice4.DisplayName = CallParadigmResources.Strings.Part;
                                                    break;
                                                case ConfiguratorTypes.NonConfigPart:
                                                    oChoice4.DisplayName = CallParadigmResources.Strings.NonConfigParts;
                                                    break;
                                            }
                                        }
                                        oConfigList.Add(oChoice4);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Choices appear in configurator list order, with each product's brand choices before
            // its secondary and stock unit choices.
            return oConfigList;
        }

        /// <summary>
        /// When SelectBrandsOnNewLine is set, the brands come from a temporary configurator built
        /// on a clone of the struct; if that throws, or the setting is off, a single default brand
        /// with ID -1 and the configurator's name is returned. An empty list returned without an
        /// exception is kept as is.
        /// </summary>
        private BrandList LoadBrandList(ConfiguratorStruct oCurrentCS)
        {
            BrandList oBrands = new BrandList();

            bool bUseDefaultBrandMethod = true;

            //Get the brands associated with each configurator.
            if (this.m_oAppObject.AppConfig.SelectBrandsOnNewLine)
            {
                bUseDefaultBrandMethod = false;
                try
                {
                    //Create a temporary configurator for this structure.
                    CallConfigurator oCallConfigurator = new CallConfigurator(oCurrentCS.Clone(), this.m_oAppObject, this.m_oProgrammingPoints, this.m_oQuote, null);
                    // GetBrands receives the empty list and its result replaces oBrands.
                    oBrands = oCallConfigurator.GetBrands(oBrands, true, false);
                }
                catch (Exception)
                {
                    //eat exception here and hope for the best.
                    bUseDefaultBrandMethod = true;
                }
            }

            if (bUseDefaultBrandMethod)
            {
                //Define default brand for each configurator.
                Brand oDefaultBrand = BrandsHelper.GetDefaultBrand(string.Empty);
                // -1 marks the default brand, which GetConfiguratorsForUser treats as always bound
                // and allowed whenever the allowed list is non-empty.
                oDefaultBrand.BrandID = -1;
                oDefaultBrand.DisplayName = oCurrentCS.ConfiguratorName;
                oBrands.Add(oDefaultBrand);
            }

            return oBrands;
        }
    }
}
