// The files name ZALDETIA.CommonLibrary by its short name (CommonLibrary.X) from inside namespace WeltaRia, and
// WeltaRia.WebCommon by its old root (ParadigmPlus.WebCommon.X): these aliases reach them.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using ParadigmPlus = global::WeltaRia;
