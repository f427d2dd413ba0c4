/*
 * Checks the validation of client discount date ranges, which returns null for valid ranges and a
 * message otherwise, and fills in an open end date.
 */
using System;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.HelperClasses;

namespace Suite.Tests
{
    public class AdminHelperTests
    {
        private static ClientDiscountEffectiveDate Range(int startDay, int? endDay)
        {
            return new ClientDiscountEffectiveDate
            {
                StartDate = new DateTime(2026, 1, startDay),
                EndDate = endDay.HasValue ? new DateTime(2026, 1, endDay.Value) : DateTime.MinValue
            };
        }

        [Fact]
        public void ClientDiscountDatesThatMeetOverlapAndAnOpenEndIsFilled()
        {
            var dates = new ClientDiscountEffectiveDateList { Range(1, 10), Range(11, null) };
            Assert.Null(AdminHelper.ValidateClientDiscountEffectiveDates(dates));
            Assert.Equal(DateTime.MaxValue, dates[1].EndDate);

            // Ranges of days 1 to 10 and 10 to 20 share day 10 and count as overlapping, while 1
            // to 10 followed by 11 onward does not.
            dates = new ClientDiscountEffectiveDateList { Range(1, 10), Range(10, 20) };
            Assert.Equal("The date ranges overlap.", AdminHelper.ValidateClientDiscountEffectiveDates(dates));
            dates = new ClientDiscountEffectiveDateList { Range(5, 2) };
            Assert.Equal("An end date cannot be before its start date.", AdminHelper.ValidateClientDiscountEffectiveDates(dates));
        }
    }
}
