// The files name ZALDETIA's namespaces by their short names (CommonLibrary.X, ApplicationObject.X) from inside
// namespace WeltaRia.CentralizedContacts: these aliases reach them.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using ApplicationObject = global::ZALDETIA.ApplicationObject;
