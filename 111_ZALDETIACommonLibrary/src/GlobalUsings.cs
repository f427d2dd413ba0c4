// ParadigmPlus.WebCommon is the old name of WeltaRia.WebCommon (011): the files that still use it reach it by this alias.
global using ParadigmPlus = global::WeltaRia;
