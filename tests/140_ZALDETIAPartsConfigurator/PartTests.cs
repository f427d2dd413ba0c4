/*
 * Checks a part's own list price and the price and parent nodes of the programming-points copy
 * made from it.
 */
using System.Collections.Generic;
using WeltaRia.ProgrammingPoints;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.PartsConfigurator;

namespace Suite.Tests
{
    public class PartTests
    {
        [Fact]
        public void APartGoesToTheProgrammingPointsPricedForItsCutLength()
        {
            var part = new Part(0) { PartID = 5, AllowsCutLength = true, ListPriceAdder = 5, ListPricePerUnit = 2, CutLength = 10 };
            // With no pricing unit source set, the price is 5 + 2 = 7; the cut length of 10 is not
            // counted.
            Assert.Equal(7f, part.CalculateListPrice());

            part.PricingUnitOfMeasureSource = PartUnitOfMeasureSource.CutLength;
            part.ParentTreeNodes = new List<PartTreeNode> { new PartTreeNode { QuestionName = "Brand", Label = "Brands" }, new PartTreeNode { Label = "Acme" } };
            PartConfiguratorPart ppPart = Part.GetProgrammingPointsPart(part, null);

            // With the cut length as pricing unit, 5 + 2 × 10 = 25.
            Assert.Equal(25f, ppPart.ListPrice);
            Assert.Equal(PartConfiguratorPartType.Stock, ppPart.PartType);
            // The expected pair takes its key from the first node's question name and its value
            // from the second node's label.
            Assert.Equal("Acme", ppPart.ParentTreeNodes["Brand"]);
        }
    }
}
