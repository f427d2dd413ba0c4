// The files name ZALDETIA's namespaces by their short names (CommonLibrary.Quotation.clsQuotation, HelperClasses.X, ...)
// from inside namespace WeltaRia, and WeltaRia by its old root (ParadigmPlus.X): one alias each here instead of a copy
// at the top of every file.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using HelperClasses = global::ZALDETIA.HelperClasses;
global using ApplicationObject = global::ZALDETIA.ApplicationObject;
global using ApplicationConfiguration = global::ZALDETIA.ApplicationConfiguration;
global using GeneralUI = global::ZALDETIA.GeneralUI;
global using Errorhandler = global::ZALDETIA.Errorhandler;
global using AdministrativeUI = global::ZALDETIA.AdministrativeUI;
global using UpdatePK = global::ZALDETIA.UpdatePK;
global using QuoteManagement = global::ZALDETIA.QuoteManagement;
global using UserManagement = global::ZALDETIA.UserManagement;
global using CallOldParadigm = global::ZALDETIA.CallOldParadigm;
global using CenterpointUI = global::ZALDETIA.CenterpointUI;
global using PKTesting = global::ZALDETIA.PKTesting;
global using ParadigmPlus = global::WeltaRia;
