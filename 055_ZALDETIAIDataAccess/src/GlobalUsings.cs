// The interfaces name the CommonLibrary's sub-namespaces by their short names (Preferences.X, NameValue.X, ...) from
// inside namespace ZALDETIA.IDataAccess: these aliases reach them.
global using NameValue = global::ZALDETIA.CommonLibrary.NameValue;
global using PKConformanceRules = global::ZALDETIA.CommonLibrary.PKConformanceRules;
global using Preferences = global::ZALDETIA.CommonLibrary.Preferences;
global using Scheduling = global::ZALDETIA.CommonLibrary.Scheduling;
