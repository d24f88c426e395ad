namespace BELRELIO.PowerForms.Lib.WSListInfo {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://formsvendor.example/")]
    public class List : object, System.ComponentModel.INotifyPropertyChanged {
        
        private ContentType selectedContentTypeField;
        
        private User currentUserField;
        
        private Field[] fieldsField;
        
        private ContentType[] contentTypesField;
        
        private ListView[] viewsField;
        
        private string iDField;
        
        private string titleField;
        
        private string urlField;
        
        private string baseTypeField;
        
        private bool enableAttachmentsField;
        
        private bool userCanViewField;
        
        private bool userCanInsertField;
        
        private bool userCanUpdateField;
        
        private bool userCanDeleteField;
        
        private bool userCanManageField;
        
        private bool userCanInsertConfListField;
        
        private bool userCanUpdateConfListField;
        
        private string languageCodeField;
        
        private string languageNameField;
        
        private string localeField;
        
        private uint lCIDField;
        
        private string calendarTypeField;
        
        private int hijriAdjustmentField;
        
        private string newFormUrlField;
        
        private string editFormUrlField;
        
        private string displayFormUrlField;
        
        private int sPVersionField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public ContentType SelectedContentType {
            get {
                return this.selectedContentTypeField;
            }
            set {
                this.selectedContentTypeField = value;
                this.RaisePropertyChanged("SelectedContentType");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public User CurrentUser {
            get {
                return this.currentUserField;
            }
            set {
                this.currentUserField = value;
                this.RaisePropertyChanged("CurrentUser");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public Field[] Fields {
            get {
                return this.fieldsField;
            }
            set {
                this.fieldsField = value;
                this.RaisePropertyChanged("Fields");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public ContentType[] ContentTypes {
            get {
                return this.contentTypesField;
            }
            set {
                this.contentTypesField = value;
                this.RaisePropertyChanged("ContentTypes");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public ListView[] Views {
            get {
                return this.viewsField;
            }
            set {
                this.viewsField = value;
                this.RaisePropertyChanged("Views");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ID {
            get {
                return this.iDField;
            }
            set {
                this.iDField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Title {
            get {
                return this.titleField;
            }
            set {
                this.titleField = value;
                this.RaisePropertyChanged("Title");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Url {
            get {
                return this.urlField;
            }
            set {
                this.urlField = value;
                this.RaisePropertyChanged("Url");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string BaseType {
            get {
                return this.baseTypeField;
            }
            set {
                this.baseTypeField = value;
                this.RaisePropertyChanged("BaseType");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool EnableAttachments {
            get {
                return this.enableAttachmentsField;
            }
            set {
                this.enableAttachmentsField = value;
                this.RaisePropertyChanged("EnableAttachments");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanView {
            get {
                return this.userCanViewField;
            }
            set {
                this.userCanViewField = value;
                this.RaisePropertyChanged("UserCanView");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanInsert {
            get {
                return this.userCanInsertField;
            }
            set {
                this.userCanInsertField = value;
                this.RaisePropertyChanged("UserCanInsert");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanUpdate {
            get {
                return this.userCanUpdateField;
            }
            set {
                this.userCanUpdateField = value;
                this.RaisePropertyChanged("UserCanUpdate");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanDelete {
            get {
                return this.userCanDeleteField;
            }
            set {
                this.userCanDeleteField = value;
                this.RaisePropertyChanged("UserCanDelete");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanManage {
            get {
                return this.userCanManageField;
            }
            set {
                this.userCanManageField = value;
                this.RaisePropertyChanged("UserCanManage");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanInsertConfList {
            get {
                return this.userCanInsertConfListField;
            }
            set {
                this.userCanInsertConfListField = value;
                this.RaisePropertyChanged("UserCanInsertConfList");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanUpdateConfList {
            get {
                return this.userCanUpdateConfListField;
            }
            set {
                this.userCanUpdateConfListField = value;
                this.RaisePropertyChanged("UserCanUpdateConfList");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LanguageCode {
            get {
                return this.languageCodeField;
            }
            set {
                this.languageCodeField = value;
                this.RaisePropertyChanged("LanguageCode");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LanguageName {
            get {
                return this.languageNameField;
            }
            set {
                this.languageNameField = value;
                this.RaisePropertyChanged("LanguageName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Locale {
            get {
                return this.localeField;
            }
            set {
                this.localeField = value;
                this.RaisePropertyChanged("Locale");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public uint LCID {
            get {
                return this.lCIDField;
            }
            set {
                this.lCIDField = value;
                this.RaisePropertyChanged("LCID");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CalendarType {
            get {
                return this.calendarTypeField;
            }
            set {
                this.calendarTypeField = value;
                this.RaisePropertyChanged("CalendarType");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int HijriAdjustment {
            get {
                return this.hijriAdjustmentField;
            }
            set {
                this.hijriAdjustmentField = value;
                this.RaisePropertyChanged("HijriAdjustment");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string NewFormUrl {
            get {
                return this.newFormUrlField;
            }
            set {
                this.newFormUrlField = value;
                this.RaisePropertyChanged("NewFormUrl");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string EditFormUrl {
            get {
                return this.editFormUrlField;
            }
            set {
                this.editFormUrlField = value;
                this.RaisePropertyChanged("EditFormUrl");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string DisplayFormUrl {
            get {
                return this.displayFormUrlField;
            }
            set {
                this.displayFormUrlField = value;
                this.RaisePropertyChanged("DisplayFormUrl");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int SPVersion {
            get {
                return this.sPVersionField;
            }
            set {
                this.sPVersionField = value;
                this.RaisePropertyChanged("SPVersion");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://formsvendor.example/")]
    public class Field : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string descriptionField;
        
        private string[] choicesField;
        
        private BDCField bDCFieldField;
        
        private string iDField;
        
        private string typeField;
        
        private bool readOnlyField;
        
        private bool hiddenField;
        
        private string displayNameField;
        
        private string nameField;
        
        private string groupField;
        
        private string formatField;
        
        private bool percentageField;
        
        private bool requiredField;
        
        private string lookupListIdField;
        
        private string lookupShowFieldField;
        
        private string userSelectionModeField;
        
        private string userSelectionScopeField;
        
        private bool fillInChoicesField;
        
        private bool richTextField;
        
        private string richTextModeField;
        
        private string defaultValueField;
        
        private bool allowMultipleField;
        
        private bool appendTextField;
        
        private string termSetIdField;
        
        private string anchorIdField;
        
        private string taxonomyHiddenFieldIdField;
        
        private bool isTaxonomyKeywordField;
        
        private bool termsForTaggingField;
        
        private bool isPathRenderedField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
                this.RaisePropertyChanged("Description");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public string[] Choices {
            get {
                return this.choicesField;
            }
            set {
                this.choicesField = value;
                this.RaisePropertyChanged("Choices");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public BDCField BDCField {
            get {
                return this.bDCFieldField;
            }
            set {
                this.bDCFieldField = value;
                this.RaisePropertyChanged("BDCField");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ID {
            get {
                return this.iDField;
            }
            set {
                this.iDField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Type {
            get {
                return this.typeField;
            }
            set {
                this.typeField = value;
                this.RaisePropertyChanged("Type");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool ReadOnly {
            get {
                return this.readOnlyField;
            }
            set {
                this.readOnlyField = value;
                this.RaisePropertyChanged("ReadOnly");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool Hidden {
            get {
                return this.hiddenField;
            }
            set {
                this.hiddenField = value;
                this.RaisePropertyChanged("Hidden");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string DisplayName {
            get {
                return this.displayNameField;
            }
            set {
                this.displayNameField = value;
                this.RaisePropertyChanged("DisplayName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
                this.RaisePropertyChanged("Name");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Group {
            get {
                return this.groupField;
            }
            set {
                this.groupField = value;
                this.RaisePropertyChanged("Group");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Format {
            get {
                return this.formatField;
            }
            set {
                this.formatField = value;
                this.RaisePropertyChanged("Format");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool Percentage {
            get {
                return this.percentageField;
            }
            set {
                this.percentageField = value;
                this.RaisePropertyChanged("Percentage");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool Required {
            get {
                return this.requiredField;
            }
            set {
                this.requiredField = value;
                this.RaisePropertyChanged("Required");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LookupListId {
            get {
                return this.lookupListIdField;
            }
            set {
                this.lookupListIdField = value;
                this.RaisePropertyChanged("LookupListId");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LookupShowField {
            get {
                return this.lookupShowFieldField;
            }
            set {
                this.lookupShowFieldField = value;
                this.RaisePropertyChanged("LookupShowField");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string UserSelectionMode {
            get {
                return this.userSelectionModeField;
            }
            set {
                this.userSelectionModeField = value;
                this.RaisePropertyChanged("UserSelectionMode");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string UserSelectionScope {
            get {
                return this.userSelectionScopeField;
            }
            set {
                this.userSelectionScopeField = value;
                this.RaisePropertyChanged("UserSelectionScope");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool FillInChoices {
            get {
                return this.fillInChoicesField;
            }
            set {
                this.fillInChoicesField = value;
                this.RaisePropertyChanged("FillInChoices");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool RichText {
            get {
                return this.richTextField;
            }
            set {
                this.richTextField = value;
                this.RaisePropertyChanged("RichText");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string RichTextMode {
            get {
                return this.richTextModeField;
            }
            set {
                this.richTextModeField = value;
                this.RaisePropertyChanged("RichTextMode");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string DefaultValue {
            get {
                return this.defaultValueField;
            }
            set {
                this.defaultValueField = value;
                this.RaisePropertyChanged("DefaultValue");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool AllowMultiple {
            get {
                return this.allowMultipleField;
            }
            set {
                this.allowMultipleField = value;
                this.RaisePropertyChanged("AllowMultiple");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool AppendText {
            get {
                return this.appendTextField;
            }
            set {
                this.appendTextField = value;
                this.RaisePropertyChanged("AppendText");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string TermSetId {
            get {
                return this.termSetIdField;
            }
            set {
                this.termSetIdField = value;
                this.RaisePropertyChanged("TermSetId");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string AnchorId {
            get {
                return this.anchorIdField;
            }
            set {
                this.anchorIdField = value;
                this.RaisePropertyChanged("AnchorId");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string TaxonomyHiddenFieldId {
            get {
                return this.taxonomyHiddenFieldIdField;
            }
            set {
                this.taxonomyHiddenFieldIdField = value;
                this.RaisePropertyChanged("TaxonomyHiddenFieldId");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsTaxonomyKeyword {
            get {
                return this.isTaxonomyKeywordField;
            }
            set {
                this.isTaxonomyKeywordField = value;
                this.RaisePropertyChanged("IsTaxonomyKeyword");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool TermsForTagging {
            get {
                return this.termsForTaggingField;
            }
            set {
                this.termsForTaggingField = value;
                this.RaisePropertyChanged("TermsForTagging");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsPathRendered {
            get {
                return this.isPathRenderedField;
            }
            set {
                this.isPathRenderedField = value;
                this.RaisePropertyChanged("IsPathRendered");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://formsvendor.example/")]
    public class BDCField : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string systemInstanceField;
        
        private string entityNameField;
        
        private string relatedFieldField;
        
        private string bDCFieldNameField;
        
        private string[] relatedLookupSPFieldNamesField;
        
        private string[] relatedLookupBDCFieldNamesField;
        
        private string entityNamespaceField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string SystemInstance {
            get {
                return this.systemInstanceField;
            }
            set {
                this.systemInstanceField = value;
                this.RaisePropertyChanged("SystemInstance");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string EntityName {
            get {
                return this.entityNameField;
            }
            set {
                this.entityNameField = value;
                this.RaisePropertyChanged("EntityName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string RelatedField {
            get {
                return this.relatedFieldField;
            }
            set {
                this.relatedFieldField = value;
                this.RaisePropertyChanged("RelatedField");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string BDCFieldName {
            get {
                return this.bDCFieldNameField;
            }
            set {
                this.bDCFieldNameField = value;
                this.RaisePropertyChanged("BDCFieldName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public string[] RelatedLookupSPFieldNames {
            get {
                return this.relatedLookupSPFieldNamesField;
            }
            set {
                this.relatedLookupSPFieldNamesField = value;
                this.RaisePropertyChanged("RelatedLookupSPFieldNames");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public string[] RelatedLookupBDCFieldNames {
            get {
                return this.relatedLookupBDCFieldNamesField;
            }
            set {
                this.relatedLookupBDCFieldNamesField = value;
                this.RaisePropertyChanged("RelatedLookupBDCFieldNames");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string EntityNamespace {
            get {
                return this.entityNamespaceField;
            }
            set {
                this.entityNamespaceField = value;
                this.RaisePropertyChanged("EntityNamespace");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://formsvendor.example/")]
    public class ContentType : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string iDField;
        
        private string nameField;
        
        private string localNameField;
        
        private bool isFolderField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ID {
            get {
                return this.iDField;
            }
            set {
                this.iDField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
                this.RaisePropertyChanged("Name");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string LocalName {
            get {
                return this.localNameField;
            }
            set {
                this.localNameField = value;
                this.RaisePropertyChanged("LocalName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool IsFolder {
            get {
                return this.isFolderField;
            }
            set {
                this.isFolderField = value;
                this.RaisePropertyChanged("IsFolder");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://formsvendor.example/")]
    public class ListView : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string iDField;
        
        private string nameField;
        
        private bool isDefaultField;
        
        private string urlField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ID {
            get {
                return this.iDField;
            }
            set {
                this.iDField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
                this.RaisePropertyChanged("Name");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool IsDefault {
            get {
                return this.isDefaultField;
            }
            set {
                this.isDefaultField = value;
                this.RaisePropertyChanged("IsDefault");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Url {
            get {
                return this.urlField;
            }
            set {
                this.urlField = value;
                this.RaisePropertyChanged("Url");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://formsvendor.example/")]
    public class User : object, System.ComponentModel.INotifyPropertyChanged {
        
        private Group[] groupsField;
        
        private string loginNameField;
        
        private string iDField;
        
        private string fullNameField;
        
        private bool isSiteAdminField;
        
        private string emailField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public Group[] Groups {
            get {
                return this.groupsField;
            }
            set {
                this.groupsField = value;
                this.RaisePropertyChanged("Groups");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LoginName {
            get {
                return this.loginNameField;
            }
            set {
                this.loginNameField = value;
                this.RaisePropertyChanged("LoginName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ID {
            get {
                return this.iDField;
            }
            set {
                this.iDField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string FullName {
            get {
                return this.fullNameField;
            }
            set {
                this.fullNameField = value;
                this.RaisePropertyChanged("FullName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsSiteAdmin {
            get {
                return this.isSiteAdminField;
            }
            set {
                this.isSiteAdminField = value;
                this.RaisePropertyChanged("IsSiteAdmin");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Email {
            get {
                return this.emailField;
            }
            set {
                this.emailField = value;
                this.RaisePropertyChanged("Email");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://formsvendor.example/")]
    public class Group : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string iDField;
        
        private string nameField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ID {
            get {
                return this.iDField;
            }
            set {
                this.iDField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
                this.RaisePropertyChanged("Name");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://formsvendor.example/")]
    public class ListResult : object, System.ComponentModel.INotifyPropertyChanged {
        
        private List listField;
        
        private string errorMessageField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public List List {
            get {
                return this.listField;
            }
            set {
                this.listField = value;
                this.RaisePropertyChanged("List");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ErrorMessage {
            get {
                return this.errorMessageField;
            }
            set {
                this.errorMessageField = value;
                this.RaisePropertyChanged("ErrorMessage");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://formsvendor.example/")]
    public class ListCollectionResult : object, System.ComponentModel.INotifyPropertyChanged {
        
        private List[] listsField;
        
        private string errorMessageField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public List[] Lists {
            get {
                return this.listsField;
            }
            set {
                this.listsField = value;
                this.RaisePropertyChanged("Lists");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ErrorMessage {
            get {
                return this.errorMessageField;
            }
            set {
                this.errorMessageField = value;
                this.RaisePropertyChanged("ErrorMessage");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class GetListInfoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        public GetListInfoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public ListResult Result {
            get {
                base.RaiseExceptionIfNecessary();
                return ((ListResult)(this.results[0]));
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class GetListInfoByContentTypeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        public GetListInfoByContentTypeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public ListResult Result {
            get {
                base.RaiseExceptionIfNecessary();
                return ((ListResult)(this.results[0]));
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class GetListsShortCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        public GetListsShortCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public ListCollectionResult Result {
            get {
                base.RaiseExceptionIfNecessary();
                return ((ListCollectionResult)(this.results[0]));
            }
        }
    }
    
}
