/*
 * When the quote's client has stored preferences, this asks the user to Apply, Update or Ignore
 * them. On Apply or Update it copies those preferences into the quote. Apply then also recomputes
 * margin preferences on every existing line item.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public static class ChangeClientNewPreferences
    {
        public static void ChangeClientAndCheckPreferences(clsApplicationObject AppObject, ref clsQuotation Quote)
        {
            // The whole prompt is skipped when the client has no stored preferences, and the quote
            // is left unchanged.
            if (AppObject.DataAccess.GetClientPreferences(Quote.ClientID).HasData(true))
            {
                FENMEROMessageBox mb = new FENMEROMessageBox();
                mb.FormIcon = AppObject.AppConfig.ApplicationIconActual;
                mb.Icon = StandardMessageBoxIcons.Question;
                mb.Caption = CenterpointQuoteControlsResources.Strings.Preferences;
                mb.Text = CenterpointQuoteControlsResources.Strings.NewClientPreferencesMessage;

                FENMEROMessageBoxButton applyButton = new FENMEROMessageBoxButton();
                applyButton.IsCancelButton = false;
                applyButton.Text = CenterpointQuoteControlsResources.Strings.Apply;
                applyButton.HelpText = CenterpointQuoteControlsResources.Strings.AppyPreferencesHelpText;
                // The Value strings are what mb.Show() returns, and they are compared below, so
                // each button must keep a distinct value.
                applyButton.Value = "Apply";
                mb.AddButton(applyButton);

                FENMEROMessageBoxButton updateButton = new FENMEROMessageBoxButton();
                updateButton.IsCancelButton = false;
                updateButton.Text = CenterpointQuoteControlsResources.Strings.Update;
                updateButton.HelpText = CenterpointQuoteControlsResources.Strings.UpdatePreferencesHelpText;
                updateButton.Value = "Update";
                mb.AddButton(updateButton);

                FENMEROMessageBoxButton ignoreButton = new FENMEROMessageBoxButton();
                // Ignore is the only button flagged as cancel. Any response other than the Apply
                // or Update value changes nothing.
                ignoreButton.IsCancelButton = true;
                ignoreButton.Text = CenterpointQuoteControlsResources.Strings.Ignore;
                ignoreButton.HelpText = CenterpointQuoteControlsResources.Strings.IgnorePreferencesHelpText;
                ignoreButton.Value = "Ignore";
                mb.AddButton(ignoreButton);

                string updateResponse = mb.Show();

                if(updateResponse == updateButton.Value || updateResponse == applyButton.Value)
                {
                    // Both accepting choices copy the client preferences into the quote, together
                    // with the current user's two-step markup amount and percent.
                    QuotePreferencesHelper.CopyUserPreferencesToQuote(Quote, AppObject.User.TwoStepMarkupAmt, AppObject.User.TwoStepMarkupPct,
                        QuotePreferencesHelper.GetClientPreferences(Quote, AppObject), AppObject);

                    // Only Apply goes on to re-run SetMarginPreferences for each line item under
                    // each master, passing that master's brand. Update leaves existing line item
                    // margins as they were.
                    if(updateResponse == applyButton.Value)
                    {
                        foreach (clsLineItemMaster LIM in Quote.LineItemMasters)
                        {
                            foreach (clsLineItem LI in LIM.LineItems)
                            {
                                PricingShared.SetMarginPreferences(Quote, LI, true, AppObject, LIM.BrandID);
                            }
                        }
                    }
                }
            }
        }
    }
}
