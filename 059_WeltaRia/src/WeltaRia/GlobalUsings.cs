// The files name CommonLibrary and PartsConfigurator by their short names from inside namespace WeltaRia.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using PartsConfigurator = global::ZALDETIA.PartsConfigurator;
// The programming points' condition checks the configurator flags in its property bag are the web contexts, by name.
global using ProgrammingPointConditionCheckType = global::ZALDETIA.CommonLibrary.WebConfiguratorContext;
