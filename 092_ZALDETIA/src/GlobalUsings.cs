// The files name CommonLibrary's sub-namespaces by their short names and WeltaRia by its old name (ParadigmPlus).
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using Quotation = global::ZALDETIA.CommonLibrary.Quotation;
global using NameValue = global::ZALDETIA.CommonLibrary.NameValue;
global using Preferences = global::ZALDETIA.CommonLibrary.Preferences;
global using Brands = global::ZALDETIA.CommonLibrary.Brands;
global using PKConformanceRules = global::ZALDETIA.CommonLibrary.PKConformanceRules;
global using ParadigmPlus = global::WeltaRia;
// ConfiguratorStruct: CommonLibrary's (WeltaRia.WebCommon has a struct of that name too).
global using ConfiguratorStruct = global::ZALDETIA.CommonLibrary.ConfiguratorStruct;
global using PKConversionErrorLevels = global::WeltaRia.PKConversionErrorLevels;
global using IncrementalPKTypes = global::ZALDETIA.AutoloaderLib.Shared.IncrementalPKTypes;
