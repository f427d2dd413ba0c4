/*
 * Checks common library types in four ways. A client grouping change log goes through its binary
 * form, and a list of such logs goes through XML. GeneralMath.Round is tested to the nearest step
 * on negative values. A customer price item's tiered additional-units savings are calculated for
 * one master line.
 */
using System;
using System.Text;
using System.Xml;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class ClientRecordTests
    {
        /// <summary>
        /// Both the log written and the log loaded into are made here, so each starts with empty
        /// store and hierarchy lists and a user object for fields to be written from and read into.
        /// </summary>
        static ClientGroupingChangeLog NewChangeLog()
        {
            return new ClientGroupingChangeLog
            {
                AddedStores = new ClientGroupingChangeStoreDetailsList(),
                DeletedStores = new ClientGroupingChangeStoreDetailsList(),
                AddedHierarchyDetails = new ClientGroupingChangeHierarchyDetailsList(),
                DeletedHierarchyDetails = new ClientGroupingChangeHierarchyDetailsList(),
                User = new ClientGroupingChangeUserDetails()
            };
        }

        [Fact]
        public void GroupChangeLogBinaryRoundTripKeepsEveryField()
        {
            Guid groupID = Guid.NewGuid();
            Guid storeID = Guid.NewGuid();
            ClientGroupingChangeLog log = NewChangeLog();
            log.ID = 12;
            log.ChangeDateTime = new DateTime(2024, 3, 5, 10, 30, 0);
            log.GroupID = groupID;
            log.GroupName = "West region";
            log.OldVersion = "3";
            log.NewVersion = "4";
            log.AddedStores.Add(new ClientGroupingChangeStoreDetails { StoreID = storeID, StoreName = "Store 9" });
            log.User.UserName = "anna";
            log.ClientGroupChangeActionType = ClientGroupingChangeActionType.StoreAdded;
            log.Summary = "Store 9 added";

            ClientGroupingChangeLog loaded = NewChangeLog();
            // The output of GetBinarySerialization goes straight into LoadBinarySerialization, so
            // each field asserted below must survive both the write and the read.
            loaded.LoadBinarySerialization(log.GetBinarySerialization());

            Assert.Equal(12, loaded.ID);
            Assert.Equal(new DateTime(2024, 3, 5, 10, 30, 0), loaded.ChangeDateTime);
            Assert.Equal(groupID, loaded.GroupID);
            Assert.Equal("West region", loaded.GroupName);
            Assert.Equal("4", loaded.NewVersion);
            // Single shows that exactly the one added store came back before its ID is compared.
            Assert.Single(loaded.AddedStores);
            Assert.Equal(storeID, loaded.AddedStores[0].StoreID);
            Assert.Equal("anna", loaded.User.UserName);
            Assert.Equal(ClientGroupingChangeActionType.StoreAdded, loaded.ClientGroupChangeActionType);
            Assert.Equal("Store 9 added", loaded.Summary);
        }

        [Fact]
        public void GroupChangeLogListXmlRoundTripKeepsEachItem()
        {
            ClientGroupingChangeLogList list = new ClientGroupingChangeLogList();
            ClientGroupingChangeLog first = NewChangeLog();
            first.ID = 1;
            first.GroupName = "North";
            ClientGroupingChangeLog second = NewChangeLog();
            second.ID = 2;
            second.GroupName = "South";
            list.Add(first);
            list.Add(second);

            StringBuilder xml = new StringBuilder();
            // The writer is disposed before ToString so everything it has buffered reaches the
            // StringBuilder.
            using (XmlWriter writer = XmlWriter.Create(xml, XmlSettingHelper.GetSettings()))
            {
                list.GetSerialization(writer);
            }
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml.ToString());
            ClientGroupingChangeLogList loaded = new ClientGroupingChangeLogList();
            // The document element is the root that the list itself wrote; the indexed asserts
            // then show the items keep their order.
            loaded.LoadSerialization(doc.DocumentElement);

            Assert.Equal(2, loaded.Count);
            Assert.Equal(1, loaded[0].ID);
            Assert.Equal("North", loaded[0].GroupName);
            Assert.Equal(2, loaded[1].ID);
            Assert.Equal("South", loaded[1].GroupName);
        }

        [Fact]
        public void RoundToNearestStepKeepsNegativeValuesNearest()
        {
            // -2.3 lies 0.3 from -2 and 0.7 from -3, so the nearest step of 1 gives -2; -2.7 is
            // 0.3 from -3 and gives -3.
            Assert.Equal(-2f, GeneralMath.Round(-2.3f, 1f, GeneralMath.RoundDirection.Nearest));
            Assert.Equal(-3f, GeneralMath.Round(-2.7f, 1f, GeneralMath.RoundDirection.Nearest));
            // -0.6 lies 0.1 from -0.5 and 0.4 from -1.0, so the nearest step of 0.5 gives -0.5;
            // the precision of 3 allows for float steps that miss -0.5 exactly.
            Assert.Equal(-0.5f, GeneralMath.Round(-0.6f, 0.5f, GeneralMath.RoundDirection.Nearest), 3);
        }

        [Fact]
        public void AdditionalUnitsSavingsTakesEveryUnitWhenFreeUnitsExceedThem()
        {
            // Spend 100 to get 1 unit free: two units of 500 earn 9 free units, more than the
            // brand has, so both units are free.
            CustomerPriceItem promotion = new CustomerPriceItem
            {
                TieredThresholdType = CustomerPriceItem.TieredThresholdTypes.ExtendedPrice,
                TieredThresholdValue = 100,
                TieredDiscountType = CustomerPriceItem.TieredDiscountTypes.AdditionalUnits,
                TieredDiscountValue = 1
            };
            clsLineItemMaster master = new clsLineItemMaster();
            master.BrandID = 4;
            master.Quantity = 2;
            clsLineItem line = new clsLineItem();
            line.CustomerListPrice = 500;
            master.LineItems.Add(line);
            LineItemMasterList masters = new LineItemMasterList();
            masters.Add(master);

            // The brand ID of 4 matches the master's BrandID, and the BrandTotal's 2 and 1000
            // match two units at 500 each.
            double savings = promotion.CalculateTieredAdditionalUnitsSavings(4, new BrandTotal(2, 1000, 1000), masters);

            // 1000 is the whole line, the two units at 500 each, because every unit is free.
            Assert.Equal(1000, savings);
        }
    }
}
