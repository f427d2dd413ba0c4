// The files name CommonLibrary's sub-namespaces by their short names and WeltaRia by its old name (ParadigmPlus).
global using Quotation = global::ZALDETIA.CommonLibrary.Quotation;
global using ParadigmPlus = global::WeltaRia;
global using ProgrammingPoints = global::WeltaRia.ProgrammingPoints;
