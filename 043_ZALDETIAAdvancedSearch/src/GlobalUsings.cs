// ParadigmPlus is the old name of the WeltaRia namespace (BaseAdvancedSearch.cs names IAdvancedSearch by it).
global using ParadigmPlus = global::WeltaRia;
