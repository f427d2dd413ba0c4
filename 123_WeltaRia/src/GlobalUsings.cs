// The files name ZALDETIA.CommonLibrary by its short name (CommonLibrary.X) from inside namespace WeltaRia, and
// WeltaRia by its old root (ParadigmPlus.ProgrammingPoints.X, ParadigmPlus.WebCommon.X): these aliases reach them.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using ParadigmPlus = global::WeltaRia;
