// The files name CommonLibrary's sub-namespace by its short name (Quotation.X) from inside namespace
// ZALDETIA.RemoteDataAccess: this alias reaches it.
global using Quotation = global::ZALDETIA.CommonLibrary.Quotation;
// ...and the old name of WeltaRia (ParadigmPlus.WebCommon.ReturnCodes), as CommonLibrary's own global alias does.
global using ParadigmPlus = global::WeltaRia;
