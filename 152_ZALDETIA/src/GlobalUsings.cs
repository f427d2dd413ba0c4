// The files name CommonLibrary's sub-namespaces by their short names and WeltaRia by its old name (ParadigmPlus).
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using Quotation = global::ZALDETIA.CommonLibrary.Quotation;
global using NameValue = global::ZALDETIA.CommonLibrary.NameValue;
global using ParadigmPlus = global::WeltaRia;
global using ConfiguratorStruct = global::ZALDETIA.CommonLibrary.ConfiguratorStruct;
global using PKBrandDependenciesList = global::ZALDETIA.AutoloaderLib.PKBrandDependenciesList;
