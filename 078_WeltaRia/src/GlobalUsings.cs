// The files name ZALDETIA's namespaces by their short names (CommonLibrary.Quotation.clsQuotation, User.clsUser, ...).
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using ApplicationObject = global::ZALDETIA.ApplicationObject;
global using ApplicationConfiguration = global::ZALDETIA.ApplicationConfiguration;
global using User = global::ZALDETIA.User;
global using QuoteDataControl = global::ZALDETIA.QuoteDataControl;
global using QuoteManagement = global::ZALDETIA.QuoteManagement;
global using CallOldParadigm = global::ZALDETIA.CallOldParadigm;
global using ConfiguratorStruct = global::ZALDETIA.CommonLibrary.ConfiguratorStruct;
global using INewQuote = global::ZALDETIA.INewQuote;
