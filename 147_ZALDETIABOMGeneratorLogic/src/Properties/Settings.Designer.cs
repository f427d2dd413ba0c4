namespace ZALDETIA.BOMGenerator.Logic.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0.9.2.0")]
        public string Version {
            get {
                return ((string)(this["Version"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_ShortDescID")]
        public string ShortDescriptionTableName {
            get {
                return ((string)(this["ShortDescriptionTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_Assemblies")]
        public string AssembliesTableName {
            get {
                return ((string)(this["AssembliesTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_Instructions")]
        public string InstructionsTableName {
            get {
                return ((string)(this["InstructionsTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_Parts")]
        public string PartsTableName {
            get {
                return ((string)(this["PartsTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_AssemblyTypes")]
        public string AssemblyTypesTableName {
            get {
                return ((string)(this["AssemblyTypesTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_InstructionTypes")]
        public string InstructionTypesTableName {
            get {
                return ((string)(this["InstructionTypesTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_ShortDescToAssembly")]
        public string ShortDescToAssemblyTableName {
            get {
                return ((string)(this["ShortDescToAssemblyTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_ShortDescToAssemblyInstruction")]
        public string ShortDescToAssemblyInstructionTableName {
            get {
                return ((string)(this["ShortDescToAssemblyInstructionTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_ShortDescToAssemblyPart")]
        public string ShortDescToAssemblyPartTableName {
            get {
                return ((string)(this["ShortDescToAssemblyPartTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_ShortDescToPartInstruction")]
        public string ShortDescToPartInstructionTableName {
            get {
                return ((string)(this["ShortDescToPartInstructionTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_ValueRules")]
        public string ValueRulesTableName {
            get {
                return ((string)(this["ValueRulesTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_VirtualFunctions")]
        public string VirtualFunctionsTableName {
            get {
                return ((string)(this["VirtualFunctionsTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_StoredProcedures")]
        public string StoredProceduresTableName {
            get {
                return ((string)(this["StoredProceduresTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_AssemblyInstructionToValueRule")]
        public string AssemblyInstructionToValueRuleTableName {
            get {
                return ((string)(this["AssemblyInstructionToValueRuleTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_AssemblyPartToValueRule")]
        public string AssemblyPartToValueRuleTableName {
            get {
                return ((string)(this["AssemblyPartToValueRuleTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_PartInstructionToValueRule")]
        public string PartInstructionToValueRuleTableName {
            get {
                return ((string)(this["PartInstructionToValueRuleTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_ValueRuleToVirtualFunction")]
        public string ValueRuleToVirtualFunctionTableName {
            get {
                return ((string)(this["ValueRuleToVirtualFunctionTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_ValueRuleToStoredProcedure")]
        public string ValueRuleToStoredProcedureTableName {
            get {
                return ((string)(this["ValueRuleToStoredProcedureTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Common")]
        public string CommonTableName {
            get {
                return ((string)(this["CommonTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_InstructionClassifications")]
        public string InstructionClassificationsTableName {
            get {
                return ((string)(this["InstructionClassificationsTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_AssemblyPartIDToValueRule")]
        public string AssemblyPartIDToValueRuleTableName {
            get {
                return ((string)(this["AssemblyPartIDToValueRuleTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_CompoundRuleToValueRule")]
        public string CompoundRuleToValueRuleTableName {
            get {
                return ((string)(this["CompoundRuleToValueRuleTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BOM_ShortDescriptionTypes")]
        public string ShortDescriptionTypesTableName {
            get {
                return ((string)(this["ShortDescriptionTypesTableName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string ConnectionStringToMaster {
            get {
                return ((string)(this["ConnectionStringToMaster"]));
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string ConnectionString {
            get {
                return ((string)(this["ConnectionString"]));
            }
            set {
                this["ConnectionString"] = value;
            }
        }
    }
}
