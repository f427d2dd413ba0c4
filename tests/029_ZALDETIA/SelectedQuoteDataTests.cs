using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;

namespace Suite.Tests
{
    public class SelectedQuoteDataTests
    {
        // The selected quantity column of a template option: the grid shows the total, the option's line stores only
        // what comes on top of the source line (12 entered over 10 stores 2).
        [Fact]
        public void TemplateOptionQuantityStoresOnlyTheExtraOverTheSourceLine()
        {
            var column = new SQDColSelectedQuantity { ForTemplateOption = true };
            using (var grid = new DataGridView())
            {
                grid.Columns.AddRange(column.cDataField);
                grid.Rows.Add();
                DataGridViewRow row = grid.Rows[0];
                row.Cells["columnSelectedQuantity"].Value = "12";
                var source = new clsLineItemMaster { Quantity = 10 };
                var option = new clsLineItemMaster();

                column.SaveData(row, source, option);

                Assert.Equal(2f, option.Quantity);
            }
        }

        // The return window's original price column (customer prices): a new line's stored price is net of its
        // restock, and a save grosses it up once for the return to take the restock off again; a second save of the
        // same window (Complete turned down for no quantity, then OK) leaves that price as it is.
        [Fact]
        public void ReturnOriginalPriceGrossesUpANewLineOnceAWindow()
        {
            var column = new SQDColRGAOriginalPrice(true);
            using (var grid = new DataGridView())
            {
                grid.Columns.AddRange(column.cDataField);
                grid.Rows.Add();
                DataGridViewRow row = grid.Rows[0];
                var line = new clsLineItem { CustomerPrice = 85, RestockPct = 0.15 };
                column.LoadData(row, null, line);

                column.SaveData(row, null, line);
                column.SaveData(row, null, line);

                Assert.Equal(100, line.CustomerPrice, 6);
            }
        }
    }
}
