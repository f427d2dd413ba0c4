// The files name ZALDETIA.CommonLibrary by its short name (CommonLibrary.X) from inside namespace WeltaRia, and
// WeltaRia by its old root (ParadigmPlus.X): these aliases reach them, as in the other parts.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using ParadigmPlus = global::WeltaRia;
// ...and ZALDETIA.ApplicationConfiguration by its last name (ApplicationConfiguration.clsApplicationConfiguration).
global using ApplicationConfiguration = global::ZALDETIA.ApplicationConfiguration;
