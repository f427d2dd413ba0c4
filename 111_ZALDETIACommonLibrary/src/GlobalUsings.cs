// ParadigmPlus.WebCommon is the old name of WeltaRia.WebCommon (011): the files that still use it reach it by this alias.
global using ParadigmPlus = global::WeltaRia;
// The XML helpers are the autoloader library's (124): XmlUtilities and the writer's WriteElementStringIfNotNull.
global using XmlUtilities = global::ZALDETIA.AutoloaderLib.XmlUtilities;
global using static ZALDETIA.AutoloaderLib.XmlWriterExtensions;
