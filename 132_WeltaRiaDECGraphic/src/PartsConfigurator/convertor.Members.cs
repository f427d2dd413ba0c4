// Convertor.Members: the members the parts configurator (099, PartsConfigurator.dll) calls.
// Its line converter is this class in its fuller form: the stock unit data access and the dealer quote line it is made
// with, the line's part read back from its line or its unit configuration, and the old line's settings carried onto
// the rebuilt one.
using System;
using System.Globalization;
using System.Xml;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.PartsConfigurator.Data;
using ZALDETIA.StockUnitDataAccess;

namespace WeltaRia.DecGraphic.PartsConfigurator
{
    public partial class Convertor
    {
        private bool m_bIsDealerQuoteLine;
        private IStockUnitDataAccess m_oStockUnitDA;
        private bool m_bDefiningSKU;

        /// <summary>
        /// With a stock unit data access, and not while a SKU is being defined, a converted line takes the client's
        /// stock unit whose hash code it matches.
        /// </summary>
        public Convertor(IDataAccess DA, int NextMinorLineNumber, Guid ConfiguratorID, Guid VersionID, int PKVersion, string ImagesPath,
            PartsAppConfig AppConfig, bool IsDealerQuoteLine, IStockUnitDataAccess StockUnitDA, bool DefiningSKU)
            : this(DA, NextMinorLineNumber, ConfiguratorID, VersionID, PKVersion, ImagesPath, AppConfig)
        {
            m_bIsDealerQuoteLine = IsDealerQuoteLine;
            m_oStockUnitDA = StockUnitDA;
            m_bDefiningSKU = DefiningSKU;
        }

        /// <summary>
        /// The line of a part in the quantity the part carries (the old line's, else one). With setUnitConfiguration, a
        /// line without a unit configuration gets the part's (its ID, database and cut length) and its hash code.
        /// </summary>
        public clsLineItemMaster ConvertPartToLIM(Part part, int BaseNumber, clsLineItemMaster oOldLIM, bool bKeepOverRidePricing, bool copyLI,
            clsQuotation Quote, clsApplicationObject applicationObject, AProgrammingPoints programmingPoints, bool setUnitConfiguration)
        {
            float quantity = part.LineItemMasterQuantity ?? (oOldLIM != null ? oOldLIM.Quantity : 1);
            clsLineItemMaster oLIM = ConvertPartToLIM(part, BaseNumber, oOldLIM, bKeepOverRidePricing, copyLI, ref Quote, (int)quantity, applicationObject, programmingPoints);
            oLIM.IsDealerQuoteLine = m_bIsDealerQuoteLine;
            if (quantity != (int)quantity)
            {
                oLIM.Quantity = quantity;
                SetQuantity((clsLineItem)oLIM.LineItems[0], quantity);
            }
            if (setUnitConfiguration)
            {
                if (string.IsNullOrEmpty(oLIM.UnitConfiguration))
                {
                    oLIM.UnitConfiguration = string.Format(CultureInfo.InvariantCulture, "<Part ID=\"{0}\" AdditionalDatabaseID=\"{1}\" PartNumber=\"{2}\" CutLength=\"{3}\" />",
                        part.PartID, part.AdditionalDatabaseID, System.Security.SecurityElement.Escape(part.PartNumber), part.CutLength);
                }
                oLIM.UnitConfigurationHashCheckDigit = oLIM.UnitConfiguration.Length;
                oLIM.UnitConfigurationHashCode = Hash.CalculateQuoteHashAsText(oLIM.UnitConfiguration, QuoteHashCodeType.LineNumber, clsQuotation.GetQuoteHashTypeVersion(Quote));
                if (!m_bDefiningSKU && m_oStockUnitDA != null)
                {
                    StockUnitHashCode hashCode = new StockUnitHashCode();
                    hashCode.HashMethod = StockUnitHashMethods.ProductKnowledge;
                    hashCode.HashCode = oLIM.UnitConfigurationHashCode;
                    hashCode.Checksum = oLIM.UnitConfigurationHashCheckDigit;
                    int skuID = m_oStockUnitDA.GetFirstHashCodeMatchID(hashCode, m_oDA.GetClient(part.AdditionalDatabaseID), oLIM.BrandID, DateTime.Today);
                    if (skuID > 0)
                    {
                        oLIM.ApplyClientSKU(m_oStockUnitDA.GetStockUnitDescription(oLIM.BrandID, skuID),
                            m_oStockUnitDA.GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(skuID, oLIM.BrandID));
                    }
                }
            }
            return oLIM;
        }

        /// <summary>
        /// The part of a line from the catalogue: by its part ID in the database of the line's brand, else by its part
        /// number; a cut length part takes the line's length. Null when the catalogue no longer has it.
        /// </summary>
        public Part ConvertLIMToPart(clsLineItemMaster oLIM, AProgrammingPoints programmingPoints, clsApplicationObject applicationObject, clsQuotation Quote)
        {
            if (oLIM == null || oLIM.LineItems.Count == 0)
            {
                return null;
            }
            clsLineItem oLI = (clsLineItem)oLIM.LineItems[0];
            Part part = FindPart(oLI.PartNumber, m_oDA.GetAdditionalDataBaseID(oLIM.BrandID), oLI.ProductCode);
            if (part == null)
            {
                return null;
            }
            if (part.AllowsCutLength)
            {
                part.CutLength = Convert.ToSingle(oLI.LineItemQuantity);
            }
            part.LineItemMasterQuantity = oLIM.Quantity;
            if (applicationObject != null && programmingPoints != null)
            {
                programmingPoints.PartsConfiguratorCustomConversion(new PartsConfiguratorCustomConversionParam(applicationObject, oLI,
                    Part.GetProgrammingPointsPart(part, m_oDA.GetClient(part.AdditionalDatabaseID)), PartsConfiguratorCustomConversionDirection.FromLineToPart, Quote));
            }
            return part;
        }

        /// <summary>
        /// The part a stock unit's line names in its unit configuration (as ConvertPartToLIM writes it), else the part
        /// of the line itself.
        /// </summary>
        public Part ConvertUnitConfigToPart(clsLineItemMaster oLIM)
        {
            if (oLIM == null || string.IsNullOrEmpty(oLIM.UnitConfiguration))
            {
                return ConvertLIMToPart(oLIM, null, null, null);
            }
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(oLIM.UnitConfiguration);
            XmlElement element = doc.DocumentElement;
            if (element.Name != "Part")
            {
                return ConvertLIMToPart(oLIM, null, null, null);
            }
            Part part = FindPart(int.Parse(element.GetAttribute("ID"), CultureInfo.InvariantCulture), int.Parse(element.GetAttribute("AdditionalDatabaseID"), CultureInfo.InvariantCulture),
                element.GetAttribute("PartNumber"));
            if (part != null)
            {
                if (part.AllowsCutLength)
                {
                    part.CutLength = float.Parse(element.GetAttribute("CutLength"), CultureInfo.InvariantCulture);
                }
                part.LineItemMasterQuantity = oLIM.Quantity;
            }
            return part;
        }

        private Part FindPart(int partID, int additionalDatabaseID, string partNumber)
        {
            Part part = partID > 0 ? m_oDA.GetPart(partID, additionalDatabaseID) : null;
            if (part == null && !string.IsNullOrEmpty(partNumber))
            {
                part = m_oDA.SelectByNumber(partNumber).Find(p => p.AdditionalDatabaseID == additionalDatabaseID);
            }
            return part;
        }

        /// <summary>
        /// Carries the old line's identity (not on a copy), locked number, room and kept prices onto the rebuilt line:
        /// overridden discounts and price modifiers keep their values, and the customer price when it is kept.
        /// </summary>
        public static void SyncLineItemMaster(clsLineItemMaster oldLIM, clsLineItemMaster newLIM, bool copy, clsApplicationConfiguration appConfigCP,
            PartsAppConfig appConfig, clsQuotation quote, bool keepOverRidePricing, bool keepOverriddenCustomerPricing)
        {
            if (!copy)
            {
                newLIM.LineItemMasterID = oldLIM.LineItemMasterID;
                newLIM.ItemID = oldLIM.ItemID;
            }
            if (oldLIM.NumberLocked)
            {
                newLIM.NumberLocked = true;
                newLIM.Number = oldLIM.Number;
            }
            newLIM.Room = oldLIM.Room;
            newLIM.isFromQuoteTemplate = oldLIM.isFromQuoteTemplate;
            if (oldLIM.LineItems.Count == 0 || newLIM.LineItems.Count == 0)
            {
                return;
            }
            clsLineItem oldLI = (clsLineItem)oldLIM.LineItems[0];
            clsLineItem newLI = (clsLineItem)newLIM.LineItems[0];
            newLI.Room = oldLI.Room;
            if (keepOverRidePricing)
            {
                KeepOverrides(oldLI.Discounts, newLI.Discounts);
                KeepOverrides(oldLI.PricingModifiers, newLI.PricingModifiers);
            }
            if (keepOverriddenCustomerPricing && oldLI.OverrideCustomerPrice)
            {
                newLI.OverrideCustomerPrice = true;
                newLI.CustomerPrice = oldLI.CustomerPrice;
                newLI.CustomerExtendedPrice = Math.Round(newLI.CustomerPrice * newLI.Quantity, 2);
            }
        }

        private static void KeepOverrides(clsNameValueVisibleList oldList, clsNameValueVisibleList newList)
        {
            foreach (clsNameValueVisible newValue in newList)
            {
                foreach (clsNameValueVisible oldValue in oldList)
                {
                    if (oldValue.Override && oldValue.Name == newValue.Name)
                    {
                        newValue.Value = oldValue.Value;
                        newValue.OriginalValue = oldValue.OriginalValue;
                        newValue.Override = true;
                        break;
                    }
                }
            }
        }

        private static void SetQuantity(clsLineItem oLI, float quantity)
        {
            oLI.Quantity = quantity;
            oLI.ManufacturerExtendedPrice = Math.Round(oLI.ManufacturerPrice * quantity, 2);
            oLI.DealerExtendedPrice = Math.Round(oLI.DealerPrice * quantity, 2);
            oLI.CustomerExtendedPrice = Math.Round(oLI.CustomerPrice * quantity, 2);
        }
    }
}
