/*
 * Builds the customer price management form over an application object whose data access returns
 * two items of one brand, one open-ended and one that ended a month ago, and reads the inner
 * control's grid by reflection. Both items show at first, with the brand's display name and the
 * None text for the open end; ticking "only show active" rebuilds the grid with the ended item
 * gone.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using TenTec.Windows.iGridLib;
using Xunit;
using ZALDETIA.AdministrativeUI;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class CustomerPriceManagementTests
    {
        // The main window's customer price management: every item is listed with its brand and an open end shown as
        // none; "only show active" rebuilds the list without the items that have ended.
        [Fact]
        public void OnlyShowActiveHidesEndedItems()
        {
            var data = new Mock<ARemoteDataAccessSQL> { DefaultValue = DefaultValue.Mock };
            // An open end is given as the value MaxValueForSmallDateTime returns, which the grid
            // shows as the None string.
            DateTime noEnd = DateTimeExtensions.MaxValueForSmallDateTime(DateTime.Today);
            var items = new CustomerPriceItemList();
            items.Add(new CustomerPriceItem { ID = 1, BrandID = 7, Description = "Spring", StartDate = DateTime.Today.AddDays(-3), EndDate = noEnd });
            // Started three months ago and ended a month ago, so this item is not active today.
            items.Add(new CustomerPriceItem { ID = 2, BrandID = 7, Description = "Winter", StartDate = DateTime.Today.AddMonths(-3), EndDate = DateTime.Today.AddMonths(-1) });
            data.Setup(d => d.GetAllCustomerPriceItems()).Returns(items);
            data.Setup(d => d.GetAllBrands(true)).Returns(new CPBrandList { new CPBrand { BrandID = 7, DisplayName = "Northline" } });
            var app = new clsApplicationObject(true) { RemoteDataAccessSQL = data.Object };

            using (var form = new FormCustomerPriceManagement(app, null))
            {
                // The price management control is taken as the form's first control; the cast
                // fails if another control comes first.
                var ctrl = (CtrlCustomerPriceManagement)form.Controls[0];
                T Field<T>(string name) => (T)typeof(CtrlCustomerPriceManagement).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(ctrl);
                iGrid grid = Field<iGrid>("iGridItems");
                Assert.Equal(2, grid.Rows.Count);
                Assert.Equal("Spring", grid.Rows[0].Cells["Name"].Value);
                Assert.Equal("Northline", grid.Rows[0].Cells["Brand"].Value);
                Assert.Equal(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.None, grid.Rows[0].Cells["End"].Value);

                // Setting Checked raises the box's change handling, so the grid rebuilds with no
                // further call.
                Field<CheckBox>("cbxOnlyShowActive").Checked = true;
                Assert.Equal(1, grid.Rows.Count);
                // The row's Tag holds the item object itself, not a copy.
                Assert.Same(items[0], grid.Rows[0].Tag);
            }
        }
    }
}
