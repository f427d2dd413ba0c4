// ParadigmPlus is the old name of the WeltaRia namespace: the files that still use it reach it by this alias.
global using ParadigmPlus = global::WeltaRia;
// A search's fields (FieldCollection.FieldsList) are a list of Field: the screens name that list type FieldList.
global using FieldList = System.Collections.Generic.List<ZALDETIA.CommonLibrary.AdvancedSearch.Field>;
// The screens outside ZALDETIA.GeneralUI (the preference controls) name its resource strings GeneralUIResources.Strings.
global using GeneralUIResources = global::ZALDETIA.GeneralUI.GeneralUIResources;
