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
    }
}
