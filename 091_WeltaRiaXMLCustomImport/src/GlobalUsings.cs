// The files name ZALDETIA.ApplicationObject by its short name (ApplicationObject.clsApplicationObject): this alias reaches it.
global using ApplicationObject = global::ZALDETIA.ApplicationObject;
global using ConfiguratorStruct = global::ZALDETIA.CommonLibrary.ConfiguratorStruct;
