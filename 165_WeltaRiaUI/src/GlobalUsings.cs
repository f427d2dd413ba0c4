// The files name CommonLibrary and its ProductGroups namespace by their short names.
global using CommonLibrary = global::ZALDETIA.CommonLibrary;
global using ProductGroups = global::ZALDETIA.CommonLibrary.ProductGroups;
// TreeNodeInTree stands in 016 (WeltaRia.BusinessLogic, the one its AddFormBusinessLogic takes) and in 203 (WeltaRia.Data).
global using TreeNodeInTree = global::WeltaRia.BusinessLogic.TreeNodeInTree;
