/*
 * A Part is one configurator list item, and it holds catalog, pricing, stock and display data as
 * plain fields and properties. CalculateListPrice turns the pricing fields into a list price. For
 * Custom parts, or parts with a custom cost, it uses the fixed cost. For cut-length pricing it
 * multiplies by the cut length, and otherwise it adds a flat unit price. GetProgrammingPointsPart
 * copies a Part, with its computed price and parent tree path, into a PartConfiguratorPart for the
 * WeltaRia.ProgrammingPoints side. The private helper maps the part type enum for that copy.
 */
using System;
using System.Collections.Generic;

using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PartsConfigurator
{
    /// <summary>
    /// The parts configurator list item object
    /// </summary>
    public class Part
    {
        public const int ADDITIONAL_DB_ID_FOR_MAIN_PARTS_DB = 0;
        public const int PK_BRAND_ID_FOR_NONBRANDED_AND_MAINPK = 0;

        /// <summary>
        /// -1 is the starting value until a real ID is assigned; the constructor does not change
        /// it.
        /// </summary>
        public int PartID = -1;
        public bool Configurable;
        public bool AllowsCutLength;
        public bool AllowsFractionalQuantity;
        /// <summary>
        /// Nullable, so a part can carry no master quantity at all; the value is passed through
        /// unchanged to the ProgrammingPoints copy.
        /// </summary>
        public float? LineItemMasterQuantity;
        /// <summary>
        /// Flat amount added to every computed list price except a custom cost, e.g. 2 added to a
        /// unit price of 1.5 gives 3.5.
        /// </summary>
        public float ListPriceAdder = 0;
        public DateTime AvailableDate = DateTime.MinValue;
        public DateTime EndManufactureDate = DateTime.MaxValue;
        public DateTime ObsoleteDate = DateTime.MaxValue;
        public int TokenID = 0;
        public string ImageFileNameSVG = String.Empty;
        public string ImageFileNamePNG = String.Empty;
        public string Brand = String.Empty;
        public string Catalog = String.Empty;
        public string Product = String.Empty;
        public string StyleShape = String.Empty;
        public int BrandID = -1;
        public int CatalogID = -1;
        public int ProductID = -1;
        public int StyleShapeID = -1;
        public string DiscountName;
        public string StockUnitDXFImage = string.Empty;
        public string StockUnitPPXName = string.Empty;
        
        private int m_iOnHandQuantity = 0;

        private string m_sCutLengthUnitOfMeasure = null;

        /// <summary>
        /// Only the CutLength value makes CalculateListPrice and
        /// StandardListPriceDependsOnCutLength scale the price by cut length; the default Resell
        /// uses the flat unit price.
        /// </summary>
        private PartUnitOfMeasureSource m_ePricingUnitOfMeasureSource = PartUnitOfMeasureSource.Resell; //original source of the UOM for ListPricePerUnit

        private float? m_fStockLength = null;

        /// <summary>
        /// Backing store for CustomPartCost; the setter stores any value whatever the part type,
        /// but the getter only exposes it for Custom and NonStock parts, so a cost set on a Stock
        /// part reappears if PartType later changes.
        /// </summary>
        private float? m_fPartCost = null;
        public string ReplacementItemMasterCode { get; set; }
        
        private ZALDETIA.CommonLibrary.Quotation.Installable m_oInstallable;

        private double m_dLaborCharge = 0;
        
        public int AdditionalDatabaseID;
        public float CutLength = 0;
        public string PartNumber { get; set; }
        public string Description { get; set; }
        public string UnitOfMeasure { get; set; }
        public string PricingUnitOfMeasure { get; set; }
        public float ListPricePerUnit { get; set; }
        public int LeadTime = -1;
        public string DiscountCodeName { get; set; }
        public string FormattedPrice { get; set; }
        /// <summary>
        /// Changed to enum to get more basic binding/types in later code
        /// </summary>
        public PartType PartType { get; set; }
        /// <summary>
        /// Cost of a custom or non-stock part; null for other part types
        /// </summary>
        public float? CustomPartCost {
            get
            {
                // Both Custom and NonStock parts may carry their own cost; for Stock parts the
                // getter returns null even when a value is stored.
                if (PartType == PartType.Custom || PartType == PartType.NonStock)
                {
                    return m_fPartCost;
                }
                else
                {
                    return null;
                }
            }
            set { m_fPartCost = value; }
        }

        public string IntegrationID { get; set; }
        public System.Guid? SelectedClientID { get; set; }

        public bool PricingComplete { get; set; }
        public List<PartTreeNode> ParentTreeNodes { get; set; }
        public List<string> AssociatedProductGroups { get; set; }

        public int PKBrandID { get; set; }
        public string PKBrandName { get; set; }

        /// <summary>
        /// Sets every string to empty instead of null and the type to Stock. Only the additional
        /// database ID comes from the caller; PartID, LeadTime and the brand, catalog, product and
        /// shape IDs keep their -1 field defaults.
        /// </summary>
        public Part(int intAdditionalDatabaseID)
        {
            this.CutLength = 0;
            this.PartType = PartType.Stock;
            // Goes through the property setter, which clears the stored part cost.
            this.CustomPartCost = null;
            this.IntegrationID = String.Empty;
            this.PartNumber = String.Empty;
            this.Description = String.Empty;
            this.UnitOfMeasure = String.Empty;
            this.ListPricePerUnit = 0;
            this.m_iOnHandQuantity = 0;
            this.ReplacementItemMasterCode = String.Empty;
            this.AdditionalDatabaseID = intAdditionalDatabaseID;
            this.DiscountCodeName = String.Empty;
            // A new part starts as fully priced; callers that fetch pricing later must set this to
            // false themselves.
            PricingComplete = true;
            this.AssociatedProductGroups = new List<string>();
        }

        /// <summary>
        /// Calculates the List Price
        /// </summary>
        /// <returns></returns>
        public float? CalculateListPrice()
        {
            // Uses the part's own CutLength field, so the result follows whatever cut length was
            // last stored on the part.
            return CalculateListPrice(CutLength);            
        }

        /// <summary>
        /// Calculates the List Price for the given cut length
        /// </summary>
        /// <param name="CutLength"></param>
        /// <returns></returns>
        public float? CalculateListPrice(float CutLength)
        {
            //part cost for custom items should NOT be dependent on other factors like percent, etc.
            if (PartType == PartType.Custom || CustomPartCost != null)
            {
                // Returns the fixed cost without ListPriceAdder. This can be null for a Custom
                // part whose cost was never set; a NonStock part with no cost falls through to the
                // formula below.
                return CustomPartCost;
            }

            float fListPriceToUse;
            // Example: with AllowsCutLength true, source CutLength, adder 2, unit price 1.5 and
            // cut length 10, the result is 2 + 10 * 1.5 = 17. If either condition fails, the
            // result is 2 + 1.5 = 3.5.
            if (AllowsCutLength && m_ePricingUnitOfMeasureSource == PartUnitOfMeasureSource.CutLength)
            {
                fListPriceToUse = ListPriceAdder + ( CutLength * ListPricePerUnit);
            }
            else
            {
                fListPriceToUse = ListPriceAdder + ListPricePerUnit;
            }
            return fListPriceToUse;
        }        

        public int OnHandQuantity
        {
            get 
            {
                return m_iOnHandQuantity;
            }

            set
            {
                m_iOnHandQuantity = value;
            }
        }

        public string CutLengthUnitOfMeasure
        {
            get
            {
                return m_sCutLengthUnitOfMeasure;
            }
            set
            {
                m_sCutLengthUnitOfMeasure = value;
            }
        }


        public PartUnitOfMeasureSource PricingUnitOfMeasureSource
        {
            get
            {
                return m_ePricingUnitOfMeasureSource;
            }
            set
            {
                m_ePricingUnitOfMeasureSource = value;
            }
        }

        public float? StockLength
        {
            get
            {
                return m_fStockLength;
            }
            set
            {
                m_fStockLength = value;
            }
        }

        public double LaborCharge
        {
            get
            {
                return m_dLaborCharge;
            }
            set
            {
                m_dLaborCharge = value;
            }
        }

        public ZALDETIA.CommonLibrary.Quotation.Installable Installable
        {
            get
            {
                return m_oInstallable;
            }
            set
            {
                m_oInstallable = value;
            }
        }
        
        /// <summary>
        /// Holds the same cut-length conditions as CalculateListPrice. It also returns false for
        /// configurable parts and for a zero unit price, because with a zero unit price the cut
        /// length cannot change the price.
        /// </summary>
        public bool StandardListPriceDependsOnCutLength
        {
            get
            {
                
                if (!this.AllowsCutLength)
                    return false;
                
                if (this.Configurable)
                    return false;

                if (this.PricingUnitOfMeasureSource != PartUnitOfMeasureSource.CutLength)
                    return false;

                if (this.ListPricePerUnit == 0)
                    return false;
                
                return true;
            }
        }

        /// <summary>
        /// Copies the part field by field. ListPrice is computed once here from the current
        /// CutLength, so later changes to the Part do not update the copy.
        /// </summary>
        public static PartConfiguratorPart GetProgrammingPointsPart(Part part, ClientInfo clientInfo)
        {
            PartConfiguratorPart ppPart = new PartConfiguratorPart();
            ppPart.PartID = part.PartID;
            ppPart.PartNumber = part.PartNumber;
            ppPart.Brand = part.Brand;
            ppPart.Catalog = part.Catalog;
            ppPart.Product = part.Product;
            ppPart.Shape = part.StyleShape;
            ppPart.UnitOfMeasure = part.UnitOfMeasure;
            ppPart.CustomPartCost = part.CustomPartCost;
            ppPart.Description = part.Description;
            ppPart.PartType = GetProgrammingPointsPartType(part.PartType);
            ppPart.ListPrice = part.CalculateListPrice();
            ppPart.ClientInfo = clientInfo;
            ppPart.PricingUnitOfMeasure = part.PricingUnitOfMeasure;
            ppPart.SelectedClientID = part.SelectedClientID;
            ppPart.LineItemMasterQuantity = part.LineItemMasterQuantity;
            ppPart.DiscountName = part.DiscountName;
            // Builds a question-name to answer map from the tree path. Each node's QuestionName is
            // paired with the Label of the node after it. Example: with nodes [A(Q=Size),
            // B(Label=Large, Q=Color), C(Label=Red)], the map is Size→Large and Color→Red. The
            // last node's question is never used, an empty question name is skipped, and the first
            // occurrence of a repeated question wins.
            ppPart.ParentTreeNodes = new Dictionary<string, string>();
            if (part.ParentTreeNodes != null)
            {
                for (int ntn = 1; ntn < part.ParentTreeNodes.Count; ntn++)
                {
                    PartTreeNode node = part.ParentTreeNodes[ntn - 1];
                    if (!string.IsNullOrEmpty(node.QuestionName) && !ppPart.ParentTreeNodes.ContainsKey(node.QuestionName))
                    {
                        ppPart.ParentTreeNodes.Add(node.QuestionName, part.ParentTreeNodes[ntn].Label);
                    }
                }
            }
            ppPart.AllowsCutLength = part.AllowsCutLength;
            ppPart.CutLength = part.CutLength;
            ppPart.ListPriceAdder = part.ListPriceAdder;
            ppPart.ListPricePerUnit = part.ListPricePerUnit;
            ppPart.PricingUnitOfMeasureSource = part.PricingUnitOfMeasureSource;
            ppPart.LeadTime = part.LeadTime;
            ppPart.AllowsFractionalQuantity = part.AllowsFractionalQuantity;
            return ppPart;
        }

        /// <summary>
        /// Any PartType value other than NonStock or Custom, including ones added later, is sent as
        /// Stock.
        /// </summary>
        private static PartConfiguratorPartType GetProgrammingPointsPartType(ZALDETIA.PartsConfigurator.PartType partType)
        {
            switch (partType)
            {
                case PartType.NonStock:
                    return PartConfiguratorPartType.NonStock;
                case PartType.Custom:
                    return PartConfiguratorPartType.Custom;
                case PartType.Stock:
                default:
                    return PartConfiguratorPartType.Stock;
            }
        }
    }
}
