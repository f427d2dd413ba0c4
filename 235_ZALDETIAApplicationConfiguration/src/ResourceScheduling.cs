/*
 * Holds the resource scheduler settings and builds them from constructor arguments, from another
 * configuration object, from the application configuration and from an XML element. The full
 * constructor copies the application's existing scheduling settings first, then applies its
 * explicit arguments, then overlays values from clsApplicationConfiguration, so each later step
 * wins. LoadConfiguration reads the scheduling element and hands its "Views" child to
 * ResourceSchedulingViewSetupList. That list builds a ResourceSchedulingViewSetup from each child
 * and keeps only the entries that carry data. Every setter is private, so after construction
 * values change only through LoadConfiguration and CopyFromAppConfig.
 */
using System;
using System.Drawing;
using System.Xml;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// Manage the configuration of the resource scheduler
    /// </summary>
    public class ResourceSchedulingConfiguration
    {
        /// <summary>
        /// Every other constructor runs this first through this(). Properties not named here keep
        /// their type defaults: ShowInstallLineFields and EnableWFQ are false, the lists, note
        /// configs and TouchTimeConfig are null, and MaxToolTipDescriptionLines has no value.
        /// </summary>
        public ResourceSchedulingConfiguration()
        {
            CenterPointConnectionString = "";
            CommandTimeout = 540;
            AlternateRowColor = Color.FromArgb(225, 255, 255);
            ShowInstallLines = false;
            ShowTouchTimes = false;
            AllowExternalUsers = false;
            ShowInstallationCharges = false;
            ShowPurchasedPartsColumn = false;
            ConfirmationProcess = false;
            ShowProductCodes = false;
            ReturnsAvailable = false;
            RetentionEnabled = false;
            UpdateShipDatesOnAppointmentConfirm = false;
            UseWorkCalendar = false;
            CheckForCompletedAppointmentsDuringCreation = false;
            AppointmentLengthIgnoresCompletedTouchTimes = false;
        }

        public ResourceSchedulingConfiguration(string centerPointConnectionString)
            : this()
        {
            this.CenterPointConnectionString = centerPointConnectionString;
        }

        /// <summary>
        /// CopyFrom brings over every value, including the source's connection string, which the
        /// argument then replaces. A null copyFrom throws when CopyFrom reads its properties.
        /// </summary>
        public ResourceSchedulingConfiguration(ResourceSchedulingConfiguration copyFrom, string centerPointConnectionString)
            : this()
        {
            this.CopyFrom(copyFrom);
            this.CenterPointConnectionString = centerPointConnectionString;
        }

        /// <summary>
        /// The order of steps matters. Values copied from appConfig.ResourceSchedulingConfiguration
        /// are overwritten by the explicit arguments, and CopyFromAppConfig then overwrites several
        /// copied values again, such as ShowInstallationCharges, ReturnsAvailable and
        /// RetentionEnabled.
        /// </summary>
        public ResourceSchedulingConfiguration(clsApplicationConfiguration appConfig, bool isCalnoVio, string centerPointConnectionString, int commandTimeOut, Color alternateRowColor, bool confirmationProcess, bool showInstallLines, bool showTouchTimes, bool showPurchasedPartsColumn, bool showInstallLineFields, bool allowExternalUsers)
            : this()
        {
            this.CopyFrom(appConfig.ResourceSchedulingConfiguration);
            this.CenterPointConnectionString = centerPointConnectionString;
            this.CommandTimeout = commandTimeOut;
            this.AlternateRowColor = alternateRowColor;
            this.ConfirmationProcess = confirmationProcess;
            this.ShowInstallLines = showInstallLines;
            this.ShowTouchTimes = showTouchTimes;
            this.ShowPurchasedPartsColumn = showPurchasedPartsColumn;
            this.ShowInstallLineFields = showInstallLineFields;
            // When isCalnoVio is true, the allowExternalUsers argument is ignored and the value
            // copied from the application's scheduling settings stays.
            if (isCalnoVio == false)
                this.AllowExternalUsers = allowExternalUsers;

            // This call must come after ShowTouchTimes is assigned, because CopyFromAppConfig
            // reads it to decide whether to take the touch time configuration.
            CopyFromAppConfig(appConfig, isCalnoVio);
        }

        /// <summary>
        /// The full constructor calls this after applying its arguments. When ShowTouchTimes is
        /// false or the application has no touch time configuration, TouchTimeConfig keeps whatever
        /// value it already had.
        /// </summary>
        internal void CopyFromAppConfig(clsApplicationConfiguration AppConfig, bool IsCalnoVio)
        {
            this.ShowInstallationCharges = AppConfig.UseLineLevelInstallation;
            this.ReturnsAvailable = AppConfig.ResourceSchedulingReturnsAvailable;
            this.ResourceSchedulingDescriptionToolTipLength = AppConfig.ResourceSchedulingDescriptionToolTipLength;
            // only allow retention/held settings to be true if on a spoke (non master), otherwise always set to false
            this.RetentionEnabled = (AppConfig.EnableRetentionAndHeldItems && (!IsCalnoVio || AppConfig.DealerSystem));
            this.ShowProductCodes = AppConfig.ServiceShowProductCode;
            if (this.ShowTouchTimes && AppConfig.TouchTimeConfiguration != null)
            {
                // only assign the touch time config values if touch times are shown
                this.TouchTimeConfig = AppConfig.TouchTimeConfiguration;
            }
            this.UpdateShipDatesOnAppointmentConfirm = AppConfig.UpdateShipDatesOnAppointmentConfirm;
            this.UseWorkCalendar = AppConfig.UseWorkCalendar;
            this.EnableWFQ = AppConfig.EnableWFQ;
            this.QuoteNoteConfigs = AppConfig.QuoteNoteConfigs;
        }

        /// <summary>
        /// Copies all 25 properties. The list-typed properties are assigned, so both objects refer
        /// to the same list instances. A property added to this class must also be added here, or
        /// the copying constructors will drop it.
        /// </summary>
        private void CopyFrom(ResourceSchedulingConfiguration copyFrom)
        {
            this.AllowExternalUsers = copyFrom.AllowExternalUsers;
            this.AlternateRowColor = copyFrom.AlternateRowColor;
            this.AppointmentLengthIgnoresCompletedTouchTimes = copyFrom.AppointmentLengthIgnoresCompletedTouchTimes;
            this.CenterPointConnectionString = copyFrom.CenterPointConnectionString;
            this.CheckForCompletedAppointmentsDuringCreation = copyFrom.CheckForCompletedAppointmentsDuringCreation;
            this.CommandTimeout = copyFrom.CommandTimeout;
            this.ConfirmationProcess = copyFrom.ConfirmationProcess;
            this.EnableWFQ = copyFrom.EnableWFQ;
            this.LineNoteFieldsForAppointments = copyFrom.LineNoteFieldsForAppointments;
            this.MaxToolTipDescriptionLines = copyFrom.MaxToolTipDescriptionLines;
            this.QuoteNoteConfigs = copyFrom.QuoteNoteConfigs;
            this.QuoteNoteFieldsForAppointments = copyFrom.QuoteNoteFieldsForAppointments;
            this.ResourceSchedulingDescriptionToolTipLength = copyFrom.ResourceSchedulingDescriptionToolTipLength;
            this.RetentionEnabled = copyFrom.RetentionEnabled;
            this.ReturnsAvailable = copyFrom.ReturnsAvailable;
            this.ShowInstallationCharges = copyFrom.ShowInstallationCharges;
            this.ShowInstallLineFields = copyFrom.ShowInstallLineFields;
            this.ShowInstallLines = copyFrom.ShowInstallLines;
            this.ShowProductCodes = copyFrom.ShowProductCodes;
            this.ShowPurchasedPartsColumn = copyFrom.ShowPurchasedPartsColumn;
            this.ShowTouchTimes = copyFrom.ShowTouchTimes;
            this.TouchTimeConfig = copyFrom.TouchTimeConfig;
            this.UpdateShipDatesOnAppointmentConfirm = copyFrom.UpdateShipDatesOnAppointmentConfirm;
            this.UseWorkCalendar = copyFrom.UseWorkCalendar;
            this.ViewSetupSettings = copyFrom.ViewSetupSettings;
        }

        public bool ConfirmationProcess { get; private set; }
        public bool ShowPurchasedPartsColumn { get; private set; }
        public bool ShowInstallationCharges { get; private set; }
        public bool AllowExternalUsers { get; private set; }
        public bool ShowTouchTimes { get; private set; }
        public bool ShowInstallLines { get; private set; }
        public bool ReturnsAvailable { get; private set; }
        public Color AlternateRowColor { get; private set; }
        public string CenterPointConnectionString { get; private set; }
        public int CommandTimeout { get; private set; }
        public bool ShowProductCodes { get; private set; }
        public TouchTimeConfiguration TouchTimeConfig { get; private set; }
        public bool ShowInstallLineFields { get; private set; }
        public bool RetentionEnabled { get; private set; }
        public int ResourceSchedulingDescriptionToolTipLength { get; private set; }
        /// <summary>
        /// This is nullable so that "never configured" differs from 0. Only LoadConfiguration or a
        /// copy sets it.
        /// </summary>
        public int? MaxToolTipDescriptionLines { get; private set; }
        public bool UpdateShipDatesOnAppointmentConfirm { get; private set; }
        public bool UseWorkCalendar { get; private set; }
        public bool EnableWFQ { get; private set; }
        public IReadOnlyList<ResourceSchedulingViewSetup> ViewSetupSettings { get; private set; }
        public ResourceSchedulingAppointmentNoteFields QuoteNoteFieldsForAppointments { get; private set; }
        public ResourceSchedulingAppointmentNoteFields LineNoteFieldsForAppointments { get; private set; }
        public IReadOnlyList<QuoteNoteConfiguration> QuoteNoteConfigs { get; private set; }
        public bool CheckForCompletedAppointmentsDuringCreation { get; private set; }
        public bool AppointmentLengthIgnoresCompletedTouchTimes { get; private set; }

        /// <summary>
        /// A null node or a node with any other name returns without changing anything. Unknown
        /// child elements are ignored. Integers and booleans use TryParse, so unreadable text keeps
        /// the earlier value. The two note-field settings use Enum.Parse, which throws on a name
        /// that is not in the enum.
        /// </summary>
        internal void LoadConfiguration(XmlNode ConfigurationNode)
        {
            // Validate Node and determine if we have any configuration values
            if (ConfigurationNode == null)
                return;
            // Names are compared after ToLower, so matching is case-insensitive; for example,
            // "RESOURCESCHEDULINGCONFIGURATION" is accepted.
            if (ConfigurationNode.Name.ToLower() != "resourceschedulingconfiguration")
                return;

            int tempInt;
            Boolean tempBool;

            foreach (XmlNode node in ConfigurationNode.ChildNodes)
            {
                switch (node.Name.ToLower())
                {
                    case "maxtooltipdescriptionlines":
                        if (Int32.TryParse(node.InnerText, out tempInt))
                            MaxToolTipDescriptionLines = tempInt;
                        break;
                    case "descriptiontooltiplength":
                        if (Int32.TryParse(node.InnerText, out tempInt))
                            ResourceSchedulingDescriptionToolTipLength = tempInt;
                        break;
                    case "returnsavailable":
                        if (bool.TryParse(node.InnerText, out tempBool))
                            this.ReturnsAvailable = tempBool;
                        break;
                    case "showpurchasedpartscolumn":
                        if (bool.TryParse(node.InnerText, out tempBool))
                            this.ShowPurchasedPartsColumn = tempBool;
                        break;
                    case "views":
                        // Each Views element builds a new list that replaces the earlier one, so
                        // if the element repeats, only the last one is kept. An exception from a
                        // malformed ViewSetup escapes from here and stops the rest of the load.
                        ResourceSchedulingViewSetupList views = new ResourceSchedulingViewSetupList(node);
                        this.ViewSetupSettings = views;
                        break;
                    case "quotenotefieldsforappointments":
                        // Enum.Parse matches names case-sensitively here and also accepts numeric
                        // text. Text that is empty or unknown raises an exception instead of
                        // keeping the default.
                        this.QuoteNoteFieldsForAppointments = (ResourceSchedulingAppointmentNoteFields)Enum.Parse(typeof(ResourceSchedulingAppointmentNoteFields), node.InnerText);
                        break;
                    case "linenotefieldsforappointments":
                        this.LineNoteFieldsForAppointments = (ResourceSchedulingAppointmentNoteFields)Enum.Parse(typeof(ResourceSchedulingAppointmentNoteFields), node.InnerText);
                        break;
                    case "checkforcompletedappointmentsduringcreation":
                        if (bool.TryParse(node.InnerText, out tempBool))
                            this.CheckForCompletedAppointmentsDuringCreation = tempBool;
                        break;
                    case "appointmentlengthignorescompletedtouchtimes":
                        if (bool.TryParse(node.InnerText, out tempBool))
                            this.AppointmentLengthIgnoresCompletedTouchTimes = tempBool;
                        break;
                }
            }
        }

    }

    /// <summary>
    /// ResourceSchedulingViewSetupList.
    /// </summary>
    public class ResourceSchedulingViewSetupList : List<ResourceSchedulingViewSetup>
    {
        /// <summary>
        /// Creates an empty list.
        /// </summary>
        public ResourceSchedulingViewSetupList()
        {
        }

        /// <summary>
        /// Load the configuration from the passed xml node into the List.
        /// </summary>
        /// <param name="ConfigurationNode">ConfigurationNode containing various resource scheduling configuration values.</param>
        public ResourceSchedulingViewSetupList(XmlNode ConfigurationNode)
        {
            // Validate Node and determine if we have any configuration values
            if (ConfigurationNode == null)
                return;
            // A null node or a node with another name leaves the list empty.
            if (ConfigurationNode.Name.ToLower() != "views")
                return;

            foreach (XmlNode nodeView in ConfigurationNode.ChildNodes)
            {
                // Each child is handed over whatever its type. Children that are not ViewSetup
                // elements produce empty setups, which HasData rejects.
                ResourceSchedulingViewSetup viewSetup = new ResourceSchedulingViewSetup(nodeView);
                // Entries without a column, or with a column but no other data, are dropped here
                // instead of being stored.
                if (viewSetup.HasData())
                    this.Add(viewSetup);
            }
        }
    }

    /// <summary>
    /// This class is used for Resource Scheduling Setup.
    /// This class holds configuration information for how each column should look in resource scheduling screen by default.
    /// It is loaded from the configuration XML.
    /// </summary>
    public class ResourceSchedulingViewSetup
    {
        public ResourceSchedulingSearchViews SearchView { get; private set; }
        /// <summary>
        /// Nullable so that a missing Column element can be told apart from column 0. HasData
        /// relies on this.
        /// </summary>
        public int? SearchColumn { get; private set; }
        public string Name { get; private set; }
        public int Order { get; private set; }
        public bool? Visible { get; private set; }
        public int Width { get; private set; }

        public bool HasData()
        {
            // A column is required, plus at least one of the other values. For example, column 2
            // with only Visible false is kept; column 2 with Order 0, no Name and Width 0 is
            // dropped; any entry without a column is dropped.
            return this.SearchColumn.HasValue && (Order > 0 || this.Visible.HasValue || !string.IsNullOrEmpty(this.Name) || Width > 0);
        }

        public ResourceSchedulingViewSetup()
        {
        }

        /// <summary>
        /// Load the configuration from the passed xml node into the business object.
        /// </summary>
        /// <param name="ConfigurationNode">ConfigurationNode containing various resource scheduling configuration values.</param>
        public ResourceSchedulingViewSetup(XmlNode ConfigurationNode)
        {
            // Validate Node and determine if we have any configuration values
            if (ConfigurationNode == null)
                return;
            if (ConfigurationNode.Name.ToLower() != "viewsetup")
                return;

            foreach (XmlNode node in ConfigurationNode.ChildNodes)
            {
                // Only element children are read, so comments and whitespace nodes inside a
                // ViewSetup are skipped.
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name.ToLower())
                    {
                        case "view":
                            // Unlike LoadConfiguration, these conversions throw on bad text.
                            // Enum.Parse fails on an unknown view, Convert.ToInt32 fails on
                            // non-numeric text, and Convert.ToBoolean accepts only "true" or
                            // "false" in any letter case.
                            this.SearchView = (ResourceSchedulingSearchViews)Enum.Parse(typeof(ResourceSchedulingSearchViews), node.InnerText);
                            break;
                        case "column":
                            // Any Column element, even one with value 0, gives SearchColumn a
                            // value and so meets the first condition in HasData.
                            this.SearchColumn = Convert.ToInt32(node.InnerText);
                            break;
                        case "name":
                            this.Name = node.InnerText;
                            break;
                        case "order":
                            this.Order = Convert.ToInt32(node.InnerText);
                            break;
                        case "visible":
                            this.Visible = Convert.ToBoolean(node.InnerText);
                            break;
                        case "width":
                            this.Width = Convert.ToInt32(node.InnerText);
                            break;
                    }
                }
            }
        }
    }
}
