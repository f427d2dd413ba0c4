// ParadigmPlus is the old name of the WeltaRia namespace: the files that still use it reach it by this alias.
global using ParadigmPlus = global::WeltaRia;
