/*
 * Stores configurator and pricing preferences through a DealerServer installation's local data
 * access. It then checks that SetQuotePreferences copies them onto a new quote. Start is never
 * called on the server here.
 */
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class QuotePreferencesHelperTests
    {
        // A new quote with the server away (LocalMode): it takes the user's preferences, pricing preferences and disclaimer
        // as Tools > User preferences stored them in the local database.
        [Fact]
        public void ANewQuoteTakesTheUsersStoredPreferences()
        {
            using (var server = new DealerServer())
            {
                clsApplicationObject app = server.Installation("office");
                var prefs = new clsPreferencesList();
                prefs.Add(new clsPreferences { Name = "GrilleType", AnswerName = "Colonial", AnswerValue = "2", GroupName = "Default" });
                app.LocalDataAccess.SavePreferences(prefs);
                // The arguments are positional. The asserts read back 0.15 as the margin, 6.25 as
                // tax 1, 40 as labor, true as freight taxable, and the last string as the
                // disclaimer. The 25 is not checked.
                app.LocalDataAccess.SaveQuotePrefs(25f, 0.15f, 6.25, 0, 0, 0, 40f, 0, true, false, 0, 0, MarkupTypes.Percent, "Prices valid 30 days");
                var quote = new clsQuotation();

                QuotePreferencesHelper.SetQuotePreferences(quote, app);

                Assert.Equal(0.15f, quote.MarginPctPreference);
                Assert.Equal(6.25, quote.Tax1Preference);
                Assert.Equal(40f, quote.LaborAmtPreference);
                Assert.True(quote.FreightTaxablePreference);
                Assert.Equal("Prices valid 30 days", quote.DisclaimerPreference);
                // Exactly one configurator preference is expected: the saved GrilleType one, with
                // AnswerValue "2".
                Assert.Equal("2", ((clsPreferences)Assert.Single(quote.ConfiguratorPreferences)).AnswerValue);
            }
        }
    }
}
