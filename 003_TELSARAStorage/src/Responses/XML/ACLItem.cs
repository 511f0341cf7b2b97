namespace TELSARA.Storage.Responses.XML {
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://ns.autodesk.com/storage/v1")]
    public partial class ACLItem {
        
        private object itemField;
        
        private string accessLevelField;
        
        [System.Xml.Serialization.XmlElementAttribute("Group", typeof(StorageUserGroup))]
        [System.Xml.Serialization.XmlElementAttribute("User", typeof(StorageUser))]
        public object Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }
        
        public string accessLevel {
            get {
                return this.accessLevelField;
            }
            set {
                this.accessLevelField = value;
            }
        }
    }
    
}
