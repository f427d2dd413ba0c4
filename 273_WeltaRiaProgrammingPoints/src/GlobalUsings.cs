// The files name ZALDETIA's parts by their short names (CommonLibrary.X, ApplicationConfiguration.X, IDataAccess.X,
// CustomUIFramework.X, StockUnitDataAccess.X) and DorroTo's calendar control as ZALDETIACalendarControl.X from inside
// namespace WeltaRia.ProgrammingPoints: these aliases reach them.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using ApplicationConfiguration = global::ZALDETIA.ApplicationConfiguration;
global using IDataAccess = global::ZALDETIA.IDataAccess;
global using CustomUIFramework = global::ZALDETIA.CustomUIFramework;
global using StockUnitDataAccess = global::ZALDETIA.StockUnitDataAccess;
global using ZALDETIACalendarControl = global::DorroTo.ZALDETIACalendarControl;
// ConfiguratorStruct: CommonLibrary's, the one the screens that call these programming points hold (WeltaRia.WebCommon
// has a struct of that name too).
global using ConfiguratorStruct = global::ZALDETIA.CommonLibrary.ConfiguratorStruct;
