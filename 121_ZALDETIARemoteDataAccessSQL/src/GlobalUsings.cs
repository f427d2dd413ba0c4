// The files name CommonLibrary's sub-namespaces by their short names (Quotation.X, NameValue.X, CommonLibrary.X, User.X)
// from inside namespace ZALDETIA.RemoteDataAccessSQL, and WeltaRia by its old names (ParadigmPlus, SeldaVex): these aliases reach them.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using Quotation = global::ZALDETIA.CommonLibrary.Quotation;
global using NameValue = global::ZALDETIA.CommonLibrary.NameValue;
global using User = global::ZALDETIA.User;
global using ParadigmPlus = global::WeltaRia;
global using SeldaVex = global::WeltaRia;
// ConfiguratorStruct: CommonLibrary's, the one ARemoteDataAccessSQL's members return (WeltaRia.WebCommon has a struct of that name too).
global using ConfiguratorStruct = global::ZALDETIA.CommonLibrary.ConfiguratorStruct;
global using PKBrandDependenciesList = global::ZALDETIA.AutoloaderLib.PKBrandDependenciesList;
global using CentralizedProductFiltering = global::ZALDETIA.CommonLibrary.CentralizedProductFiltering;
global using DealerVendor = global::ZALDETIA.CommonLibrary.DealerVendor;
global using PKBrandDependencies = global::ZALDETIA.AutoloaderLib.PKBrandDependencies;
global using Scheduling = global::ZALDETIA.CommonLibrary.Scheduling;
global using SeparationMode = global::ZALDETIA.CommonLibrary.SeparationMode;
