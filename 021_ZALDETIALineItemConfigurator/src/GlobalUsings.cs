// The file names WeltaRia by its old name (ParadigmPlus).
global using ParadigmPlus = global::WeltaRia;
