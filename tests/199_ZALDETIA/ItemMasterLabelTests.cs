/*
 * Builds an inventory item with two branch locations and one vendor part, plus sub locations keyed
 * by location. It then parses the item master label XML produced for them and checks that each sub
 * location sits under its own location and that the vendor part is listed.
 */
using System.Collections.Generic;
using System.Xml;
using Xunit;
using ZALDETIA.InventoryManager;
using ZALDETIA.InventoryManager.CommonLibrary;

namespace Suite.Tests
{
    public class ItemMasterLabelTests
    {
        // An item master label carries the item, each location with the sub locations that lie in it, and its vendors.
        [Fact]
        public void LabelXmlHoldsTheItemItsLocationsWithTheirSubLocationsAndItsVendors()
        {
            var item = new InventoryItem { ItemID = 42, Code = "HNG-100", Description = "Butt hinge", GroupName = "Hardware", Cost = 2.5 };
            item.ItemLocations.Add(new ItemLocation { BranchID = 1, Branch = "Main", QuantityOnHand = 12, AvailableQuantity = 10 });
            item.ItemLocations.Add(new ItemLocation { BranchID = 2, Branch = "East", QuantityOnHand = 3 });
            item.VendorParts.Add(new VendorPart { VendorName = "Acme", VendorPartNumber = "A-77", Cost = 2.1 });
            // Each sub location's LocationID matches a branch ID above, so Rack A belongs to Main
            // (1) and Shelf 3 to East (2).
            var subLocations = new List<SubLocationForItem>
            {
                new SubLocationForItem { ID = 7, LocationID = 1, Name = "Rack A", Code = "RA", Quantity = 8 },
                new SubLocationForItem { ID = 9, LocationID = 2, Name = "Shelf 3", Code = "S3", Quantity = 3 }
            };

            var doc = new XmlDocument();
            // The method returns a fragment, and wrapping it in one root element lets XmlDocument
            // parse it, since a document must have a single root.
            doc.LoadXml("<ItemMasters>" + InventoryBusinessLogic.GetItemMasterLabelXml(item, subLocations) + "</ItemMasters>");

            XmlNode label = doc.DocumentElement.SelectSingleNode("ItemMaster");
            Assert.Contains("HNG-100", label.InnerXml);
            XmlNodeList locations = label.SelectNodes("Locations/Location");
            Assert.Equal(2, locations.Count);
            // Locations are expected in the order they were added, with Main first, holding Rack A
            // but not Shelf 3.
            Assert.Contains("Rack A", locations[0].InnerXml);
            Assert.DoesNotContain("Shelf 3", locations[0].InnerXml);
            Assert.Contains("Shelf 3", locations[1].InnerXml);
            // The ".//" path finds a Vendors element at any depth under the label.
            Assert.Contains("A-77", label.SelectSingleNode(".//Vendors").InnerXml);
        }
    }
}
