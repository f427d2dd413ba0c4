using System.Collections.ObjectModel;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// One row of the preferences tab: the unit (category) it belongs to, the question (name), the answer
    /// the configuration holds (value), the preference's own answer (default value) and a description.
    /// The tab's list view binds to these five properties by name.
    /// </summary>
    public class PreferencesTabPieceOfInfo
    {
        public PreferencesTabPieceOfInfo(string Category, string Name, string Value, string DefaultValue, string Description)
        {
            this.Category = Category;
            this.Name = Name;
            this.Value = Value;
            this.DefaultValue = DefaultValue;
            this.Description = Description;
        }

        public string Category { get; }
        public string Name { get; }
        public string Value { get; }
        public string DefaultValue { get; }
        public string Description { get; }
    }

    /// <summary>
    /// The rows of the preferences tab. Observable, as the tab binds it once and
    /// BusinessLogicQandA.RefreshPreferenceDisplay clears and refills it in place.
    /// </summary>
    public class PreferencesTabPieceOfInfoList : ObservableCollection<PreferencesTabPieceOfInfo>
    {
    }
}
