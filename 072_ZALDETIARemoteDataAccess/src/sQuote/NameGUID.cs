namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Xml.Serialization;
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class NameGUID : WELLERIABinarySerialization {
        
        private string nameField;
        
        private int quantityValueField;
        
        private System.Guid idField;
        
        private FOB fOBField;
        
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        public int QuantityValue {
            get {
                return this.quantityValueField;
            }
            set {
                this.quantityValueField = value;
            }
        }
        
        public System.Guid ID {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
        
        public FOB FOB {
            get {
                return this.fOBField;
            }
            set {
                this.fOBField = value;
            }
        }
    }
}
