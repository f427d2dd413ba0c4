// The files name CommonLibrary and ApplicationObject by their short names from inside namespace WeltaRia.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using ApplicationObject = global::ZALDETIA.ApplicationObject;
