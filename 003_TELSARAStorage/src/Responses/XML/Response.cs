namespace TELSARA.Storage.Responses.XML {
    using System.Xml.Serialization;


    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://ns.autodesk.com/storage/v1")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://ns.autodesk.com/storage/v1", IsNullable=false)]
    public partial class Response {
        
        private int itemsPerPageField;
        
        private bool itemsPerPageFieldSpecified;
        
        private long startIndexField;
        
        private bool startIndexFieldSpecified;
        
        private long totalResultsField;
        
        private bool totalResultsFieldSpecified;
        
        private StoredItem[] filesField;
        
        private StoredItem[] foldersField;
        
        private Category[] categoriesField;
        
        private string errorField;

        private SharedToken sharedTokenField;

        public int itemsPerPage {
            get {
                return this.itemsPerPageField;
            }
            set {
                this.itemsPerPageField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool itemsPerPageSpecified {
            get {
                return this.itemsPerPageFieldSpecified;
            }
            set {
                this.itemsPerPageFieldSpecified = value;
            }
        }
        
        public long startIndex {
            get {
                return this.startIndexField;
            }
            set {
                this.startIndexField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool startIndexSpecified {
            get {
                return this.startIndexFieldSpecified;
            }
            set {
                this.startIndexFieldSpecified = value;
            }
        }
        
        public long totalResults {
            get {
                return this.totalResultsField;
            }
            set {
                this.totalResultsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool totalResultsSpecified {
            get {
                return this.totalResultsFieldSpecified;
            }
            set {
                this.totalResultsFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlArrayAttribute()]
        [System.Xml.Serialization.XmlArrayItemAttribute("File", IsNullable=false)]
        public StoredItem[] Files {
            get {
                return this.filesField;
            }
            set {
                this.filesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute()]
        [System.Xml.Serialization.XmlArrayItemAttribute("Folder", IsNullable=false)]
        public StoredItem[] Folders {
            get {
                return this.foldersField;
            }
            set {
                this.foldersField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute()]
        [System.Xml.Serialization.XmlArrayItemAttribute(IsNullable=false)]
        public Category[] Categories {
            get {
                return this.categoriesField;
            }
            set {
                this.categoriesField = value;
            }
        }
        
        public string error {
            get {
                return this.errorField;
            }
            set {
                this.errorField = value;
            }
        }

        public SharedToken SharedToken {
            get {
                return this.sharedTokenField;
            }
            set {
                this.sharedTokenField = value;
            }
        }

    }    
}
