// The files name CommonLibrary and its ProductGroups namespace by their short names.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using ProductGroups = global::ZALDETIA.CommonLibrary.ProductGroups;
