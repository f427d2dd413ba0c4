using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Purchasing;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;

namespace Suite.Tests
{
    public class CommonLibraryTests
    {
        [Fact]
        public void TripleDesEncryptionRoundTripGivesBackTheText()
        {
            byte[] key = Encoding.ASCII.GetBytes("0123456789abcdefghijklmn");
            byte[] iv = Encoding.ASCII.GetBytes("12345678");
            byte[] secret = EncryptionTripleDES.EnCrypt("Quote 42 for dealer 7", key, iv);
            Assert.NotEqual(Encoding.ASCII.GetBytes("Quote 42 for dealer 7"), secret);
            Assert.Equal("Quote 42 for dealer 7", EncryptionTripleDES.DeCrypt(Convert.ToBase64String(secret), key, iv));
        }

        [Fact]
        public void DbFactoryOpensTheSqliteFileItCreated()
        {
            // DBFactory is internal to the library: its own calls are reached by name.
            Type f = typeof(SQLHelper).Assembly.GetType("ZALDETIA.LocalDataAccess.DBFactory", true);
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".db3");
            var type = (DataProviderType)f.GetMethod("GetDataProviderType", new[] { typeof(string) }).Invoke(null, new object[] { path });
            string cs = (string)f.GetMethod("GetConnectionString").Invoke(null, new object[] { type, path, null });
            MethodInfo connect = f.GetMethod("GetConnection", new[] { typeof(DataProviderType), typeof(string) });
            MethodInfo command = f.GetMethod("GetCommand", new[] { typeof(DataProviderType), typeof(string), typeof(IDbConnection) });
            try
            {
                using (var conn = (DbConnection)connect.Invoke(null, new object[] { type, cs }))
                {
                    conn.Open();
                    ((DbCommand)command.Invoke(null, new object[] { type, "CREATE TABLE Brands (BrandID int, DisplayName text)", conn })).ExecuteNonQuery();
                    ((DbCommand)command.Invoke(null, new object[] { type, "INSERT INTO Brands VALUES (3, 'Patio')", conn })).ExecuteNonQuery();
                }
                Assert.Equal(DataProviderType.SQLite, type);
                Assert.True(File.Exists(path));
                using (var conn = (DbConnection)connect.Invoke(null, new object[] { type, cs }))
                {
                    conn.Open();
                    var read = (DbCommand)command.Invoke(null, new object[] { type, "SELECT DisplayName FROM Brands WHERE BrandID = 3", conn });
                    Assert.Equal("Patio", read.ExecuteScalar());
                }
            }
            finally
            {
                System.Data.SQLite.SQLiteConnection.ClearAllPools();
                File.Delete(path);
            }
        }

        [Fact]
        public void PreferenceIsReadBackFromItsXml()
        {
            var saved = new ZALDETIA.CommonLibrary.Preferences.clsPreferences
            {
                Name = "Exterior Color", AnswerName = "Color", AnswerValue = "Bronze",
                GroupName = "Frame", HeaderName = "Options", BrandID = 4, BackendGroupName = "FRAME"
            };
            var loaded = new ZALDETIA.CommonLibrary.Preferences.clsPreferences();
            loaded.LoadSerialization(saved.GetSerialization());
            Assert.Equal(new object[] { "Exterior Color", "Color", "Bronze", "Frame", "Options", 4, "FRAME" },
                new object[] { loaded.Name, loaded.AnswerName, loaded.AnswerValue, loaded.GroupName, loaded.HeaderName, loaded.BrandID, loaded.BackendGroupName });
        }

        [Fact]
        public void TimedMessageBoxShowsAndAnswersWithItsTimedButton()
        {
            DialogResult result = ZALDETIATimedMessageBox.Show("Save the quote?", "Quote", MessageBoxButtons.YesNo, ZALDETIATimedButton.No, 1);
            Assert.Equal(DialogResult.No, result);
        }

        // The configurator's change tracking takes the workflows the user may run, each with its own tracker once (the
        // workflows are listed from the enum, whose members are its values, one name each).
        [Fact]
        public void ChangeTrackingTakesEachRequestedWorkflowOnce()
        {
            var changes = new UserConfigurationChangeManager();
            changes.InitializeTrackingWorkflows(UserConfigurationChangeWorkflows.GlobalChange | UserConfigurationChangeWorkflows.LineDefaults);

            changes.StartTracking(UserConfigurationChangeWorkflows.LineDefaults);

            Assert.True(changes.TrackingIsStarted(UserConfigurationChangeWorkflows.LineDefaults));
            Assert.False(changes.TrackingIsStarted(UserConfigurationChangeWorkflows.GlobalChange));
        }

        // A quote's discounts: a fixed 20 on a master whose first line is canceled is spread over the lines after it
        // and the install charge (a base of 200, so 10%), and a second discount of 5% reaches the install charge too:
        // 15 off the line and 15 off the charge.
        [Fact]
        public void QuoteDiscountsCountTheLinesAfterACanceledOneAndEveryDiscountOnAnInstallCharge()
        {
            var quote = new clsQuotation();
            var lim = new clsLineItemMaster();
            lim.AddLineItem(new clsLineItem { DealerPrice = 50, DealerExtendedPrice = 50, Quantity = 1, Canceled = CanceledStatus.True });
            var line = new clsLineItem { DealerPrice = 100, DealerExtendedPrice = 100, Quantity = 1 };
            line.InstallationCharges.Add(new Charge { DealerExtendedPrice = 100, Invoiceable = true });
            lim.AddLineItem(line);
            quote.LineItemMasters.Add(lim);
            quote.QuoteDiscounts.Add(new QuoteDiscount { PriceLevel = QuoteDiscountPriceLevel.Dealer, ValueType = QuoteDiscountValueType.FixedAmount, Value = 20 });
            quote.QuoteDiscounts.Add(new QuoteDiscount { PriceLevel = QuoteDiscountPriceLevel.Dealer, ValueType = QuoteDiscountValueType.Percentage, Value = 5 });

            QuotePricingTotals totals = Pricing.GetQuoteTotals(quote, new QuotePricingParams());

            Assert.Equal(30m, totals.QuoteDiscountTotals.TotalDealerDiscount);
        }

        // The ship date's exclusions, as the ship date screen lists them (123's FormShipDateExclusionMessages adds the
        // max days from today one), load back from their binary form.
        [Fact]
        public void ShipDateExclusionsWithTheMaxDaysFromTodayOneLoadBack()
        {
            var list = new ShipDateExclusionMessageList { new MaxDaysFromTodayShipDateExclusionMessage(30) };
            var loaded = new ShipDateExclusionMessageList();

            loaded.LoadBinarySerialization(list.GetBinarySerialization());

            Assert.Equal(30, ((MaxDaysFromTodayShipDateExclusionMessage)Assert.Single(loaded)).MaxDaysFromToday);
        }

        // A brand version filtering rule, as the filter rules screen keeps it, loads back from its binary form with its
        // brand, version and type, and the fields after them.
        [Fact]
        public void BrandVersionFilteringRuleLoadsBackFromItsBinaryForm()
        {
            var rule = new BrandVersionFilteringRule { RuleID = 5, BrandID = 7, BrandVersion = 300, RuleType = VersionType.PK,
                StartDate = new DateTime(2026, 1, 1), EndDate = new DateTime(2026, 12, 31), AllClients = true };
            var loaded = new BrandVersionFilteringRule();

            loaded.LoadBinarySerialization(rule.GetBinarySerialization());

            Assert.Equal(new object[] { 7, 300, VersionType.PK, new DateTime(2026, 12, 31), true },
                new object[] { loaded.BrandID, loaded.BrandVersion, loaded.RuleType, loaded.EndDate, loaded.AllClients });
        }

        // A line's promotions, as a copied line takes them: the copy keeps the promotion's ID and tiered discount, and a
        // change to the copy leaves the original's savings alone.
        [Fact]
        public void ClonedPromotionsAreCopiesWithTheirIdAndTieredDiscount()
        {
            var promotions = new AppliedCustomerPromotionList { new AppliedCustomerPromotion { PromotionID = 12, DefaultDescription = "Spring",
                Savings = 40, IsTieredPromotion = true, TieredDiscountType = CustomerPriceItem.TieredDiscountTypes.Amount, TieredDiscountValue = 40 } };

            AppliedCustomerPromotionList copy = promotions.Clone();
            copy[0].Savings = 10;

            Assert.Equal(40, promotions[0].Savings);
            Assert.Equal(new object[] { 12, true, CustomerPriceItem.TieredDiscountTypes.Amount, 40.0 },
                new object[] { copy[0].PromotionID, copy[0].IsTieredPromotion, copy[0].TieredDiscountType, copy[0].TieredDiscountValue });
        }

        // The product lines with product group dates: a WSID whose only group closed for quoting years ago is filtered
        // out, and the WSID after it, which has no groups, stays.
        [Fact]
        public void ProductLinesKeepAWsidWithoutGroupsListedAfterAClosedOne()
        {
            string dates = "<StartQuoteDate>2000-01-01</StartQuoteDate><StartOrderDate>2000-01-01</StartOrderDate>"
                + "<StartShipDate>2000-01-01</StartShipDate><StopQuoteDate>2001-01-01</StopQuoteDate>"
                + "<StopOrderDate>2001-01-01</StopOrderDate><StopShipDate>2001-01-01</StopShipDate>";
            string xml = "<Series><ProductGroupWSIDS><WSID><ID>1</ID><ProductGroups><ProductGroup><ID>1</ID><Name>Old</Name>"
                + dates + "<IsInclude>False</IsInclude><Clients/></ProductGroup></ProductGroups></WSID><WSID><ID>2</ID></WSID>"
                + "</ProductGroupWSIDS><SeriesList><Series><Name>Casement</Name><WSIDS><WSID Switch=\"A\">1</WSID>"
                + "<WSID Switch=\"B\">2</WSID></WSIDS></Series></SeriesList></Series>";
            var list = new SeriesList();

            list.LoadSerialization(xml, true, Guid.NewGuid());

            Assert.Equal(2, ((SeriesWSID)Assert.Single(list[0].WSIDList)).WSID);
        }

        // Purchasing's regrouping separates a group of two parts into one group each, the work order number up to its
        // first space becoming the group's; a number without a space is kept whole.
        [Fact]
        public void RegroupingSeparatesPartsWhoseWorkOrderNumbersHaveNoSpace()
        {
            var group = new PurchasedPartsGroup();
            group.PurchasedParts.Add(new PurchasedPart { WorkOrderNumber = "1001 A" });
            group.PurchasedParts.Add(new PurchasedPart { WorkOrderNumber = "1002" });

            List<PurchasedPartsGroup> groups = PurchaseLib.SeparatePurchasedPartsGroups(new List<PurchasedPartsGroup> { group });

            Assert.Equal(new[] { "1001", "1002" }, groups.Select(g => g.WorkOrderNumber));
        }

        // Insert Row on a grid the user can add rows to, with no cell chosen: the row is added at the end, ahead of the
        // new-row placeholder.
        [Fact]
        public void InsertRowWithNoCurrentCellAddsTheRowAheadOfTheNewRow()
        {
            using (var grid = new DataGridView())
            {
                grid.Columns.Add("Part", "Part");
                grid.Rows.Add("Sash");

                int index = DataGridViewHelper.InsertRow(grid);

                Assert.Equal(1, index);
                Assert.Equal(3, grid.RowCount);
                Assert.Equal("Sash", grid.Rows[0].Cells[0].Value);
                Assert.True(grid.Rows[2].IsNewRow);
            }
        }
    }
}
