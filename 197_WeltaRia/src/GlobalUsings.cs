// The model's files name ZALDETIA.CommonLibrary by its short name (CommonLibrary.X) from inside namespace WeltaRia,
// and the render control by its old root (Controls.RenderControl.X = DorroTo.RenderControl.X): these aliases reach them.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using Controls = global::DorroTo;
// ParadigmPlus is the model's old root namespace (ParadigmPlus.AnsweredBy = WeltaRia.AnsweredBy).
global using ParadigmPlus = global::WeltaRia;
// The XML helpers are the autoloader library's (124).
global using XmlUtilities = global::ZALDETIA.AutoloaderLib.XmlUtilities;
