/*
 * Initializes the price book editor with a book that has a name, the default flag and a start date
 * but no end date, then reads the controls back by their names.
 */
using System;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI;

namespace Suite.Tests
{
    public class FormEditPriceBookTests
    {
        // The price book editor shows the book's values; an open end date (DateTime.MinValue) shows as no date.
        [Fact]
        public void PriceBookEditorShowsTheBookAndItsOpenEndDate()
        {
            using (var form = new FormEditPriceBook())
            {
                var start = new DateTime(2026, 3, 1);
                // EndDate is left at its default, which the editor is expected to show as an
                // unchecked end picker.
                form.Initialize("Server=none", null, new clsPriceBook { Name = "Spring", IsDefault = true, StartDate = start });

                Assert.Equal("Spring", form.Controls.Find("txtName", true)[0].Text);
                Assert.True(((CheckBox)form.Controls.Find("chkIsDefault", true)[0]).Checked);
                var startPicker = (DateTimePicker)form.Controls.Find("dtpStartDate", true)[0];
                Assert.True(startPicker.Checked);
                // Only the date part is compared, since the picker's Value may carry a time of
                // day.
                Assert.Equal(start, startPicker.Value.Date);
                Assert.False(((DateTimePicker)form.Controls.Find("dtpEndDate", true)[0]).Checked);
            }
        }
    }
}
