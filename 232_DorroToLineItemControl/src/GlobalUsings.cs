// ParadigmPlus is the old name of WeltaRia: the files that still use it reach it by this alias.
global using ParadigmPlus = global::WeltaRia;
