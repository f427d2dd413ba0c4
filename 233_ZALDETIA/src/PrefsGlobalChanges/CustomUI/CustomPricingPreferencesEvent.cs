using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework.Events;
using System;
using System.Windows.Forms;

namespace ZALDETIA.PrefsGlobalChanges.CustomUI
{
    /// <summary>
    /// Event fires when pricing preferences are changed by the custom code provider. A
    /// subscriber can't stop this event from happening, but they can change how it affects
    /// the UI. Sub will get preferences
    /// Will send back a parameter object with a success boolean and the preferences object.
    /// </summary>
    public class PreferencesChangedByCustomEvent : PubSubEvent<PreferencesChangedByCustomParameters>
    { }

    /// <summary>
    /// This event will fire when CPointQuotePrefs is instantiated which is only on the Quote Preferences screen.
    /// Use this event if you need to make changes to the preferences based on information stored in the quote xml
    /// The subscriber can't stop the initialization from happening but can change how it turns out.
    /// </summary>
    public class CustomPricingPreferencesInitEvent : PubSubEvent<CustomPricingPreferencesInitParameters>
    {
    }

    /// <summary>
    /// Passed to subscribers of CustomPricingPreferencesInitEvent. The client ID is its only data.
    /// </summary>
    public class CustomPricingPreferencesInitParameters
    {
        public Guid ClientID
        {
            get;
            set;
        }
    }

    /// <summary>
    /// This event will fire when the Save button is clicked and the quote pricing preferences are saved.
    /// The subscriber has to create an listener and store the fields that need to be saved and return them in 
    /// the parameter object.
    /// When the save routine sees the parameter object has fields to save it handles storing them into the quote. 
    /// The subscriber doesn't need to store fields from this event into the prefs object
    /// on the CPCode (that's not possible anyway), but use the return parameters.
    /// The parameter object remains on the QbmScreen while the quote is open and will be passed whenever the custom pricing preferences
    /// are accessed (e.g. for bill of material pricing)
    /// </summary>
    public class SaveCustomPricingPreferencesFieldsEvent : PubSubEvent<SaveCustomPricingPreferencesFieldsParameters>
    {
    }

    /// <summary>
    /// Passed to subscribers of SaveCustomPricingPreferencesFieldsEvent. The client ID is its only
    /// data.
    /// </summary>
    public class SaveCustomPricingPreferencesFieldsParameters
    {
        public Guid ClientID
        {
            get;
            set;
        }
    }

    /// <summary>
    /// Carries the application object to custom pricing preference code.
    /// </summary>
    public class CustomPricingPreferencesParameters
    {
        public CustomPricingPreferencesParameters()
        { }

        public clsApplicationObject AppObject
        {
            get;
            set;
        }
    }

    /// <summary>
    /// Payload for PreferencesChangedByCustomEvent. Each constructor sets only the values it takes.
    /// Members it omits keep their defaults: null for Quote and PrefTabControl, false for
    /// PreferencesChanged.
    /// </summary>
    public class PreferencesChangedByCustomParameters
    {
        public PreferencesChangedByCustomParameters()
        { }

        /// <summary>
        /// The tab control is supplied so a subscriber can adjust the preference tabs as well as
        /// the data.
        /// </summary>
        public PreferencesChangedByCustomParameters(clsQuotation quote, QuotingPreferences preferences, bool preferencesChanged, TabControl tabControl)
        {
            this.Quote = quote;
            this.Preferences = preferences;
            this.PreferencesChanged = preferencesChanged;
            this.PrefTabControl = tabControl;
        }

        public PreferencesChangedByCustomParameters(clsQuotation quote, QuotingPreferences preferences, bool preferencesChanged)
        {
            this.Quote = quote;
            this.Preferences = preferences;
            this.PreferencesChanged = preferencesChanged;
        }

        public PreferencesChangedByCustomParameters(clsQuotation quote, QuotingPreferences preferences, TabControl tabControl)
        {
            this.Quote = quote;
            this.Preferences = preferences;
            this.PrefTabControl = tabControl;
        }

        public PreferencesChangedByCustomParameters(clsQuotation quote, QuotingPreferences preferences)
        {
            this.Quote = quote;
            this.Preferences = preferences;
        }
        /// <summary>
        /// For use where no quote exists, so Quote stays null.
        /// </summary>
        public PreferencesChangedByCustomParameters(QuotingPreferences preferences)
        {
            this.Preferences = preferences;
        }

        public clsQuotation Quote
        {
            get;
            set;
        }

        public QuotingPreferences Preferences
        {
            get;
            set;
        }

        /// <summary>
        /// False unless set, whether through a constructor that takes it or afterwards.
        /// </summary>
        public Boolean PreferencesChanged
        {
            get;
            set;
        }

        public TabControl PrefTabControl
        {
            get;
            set;
        }
    }
}
