// The files name ZALDETIA's libraries by their short names from inside namespace WeltaRia (CommonLibrary.X,
// User.clsUser, ApplicationObject.X, IDataAccess.IDataAccess), the render control by its old root
// (Controls.RenderControl.X) and WeltaRia.WebCommon by its old root (ParadigmPlus.WebCommon.X): these aliases reach them.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using User = global::ZALDETIA.User;
global using ApplicationObject = global::ZALDETIA.ApplicationObject;
global using IDataAccess = global::ZALDETIA.IDataAccess;
global using Controls = global::DorroTo;
global using ParadigmPlus = global::WeltaRia;
global using IInvoiceCreator = global::ZALDETIA.IInvoiceCreator;
global using XmlUtilities = global::ZALDETIA.AutoloaderLib.XmlUtilities;
