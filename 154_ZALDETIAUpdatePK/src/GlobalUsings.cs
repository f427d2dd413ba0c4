// The files name CommonLibrary's NameValue namespace by its short name (WeltaRia has a class of that name).
global using NameValue = global::ZALDETIA.CommonLibrary.NameValue;
