namespace BELRELIO.PowerForms.Lib.WSData {
    using System.Diagnostics;
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class List : object, System.ComponentModel.INotifyPropertyChanged {
        
        private ContentType selectedContentTypeField;
        
        private User currentUserField;
        
        private Field[] fieldsField;
        
        private ContentType[] contentTypesField;
        
        private ListView[] viewsField;
        
        private string idField;
        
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
                return this.idField;
            }
            set {
                this.idField = value;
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class FormTemplate : object, System.ComponentModel.INotifyPropertyChanged {
        
        private List mossListField;
        
        private User currentUserField;
        
        private string customizationIdField;
        
        private string conditionField;
        
        private string metadataField;
        
        private string contentTypeField;
        
        private WebServiceCall[] webServiceCallsField;
        
        private SQLQuery[] sQLQueriesField;
        
        private ListQuery[] listQueriesField;
        
        private FormTab[] tabsField;
        
        private string hAlignField;
        
        private string headerField;
        
        private string listTitleField;
        
        private string includesField;
        
        private int heightField;
        
        private int widthField;
        
        private string cultureField;
        
        private string calendarField;
        
        private bool rTLField;
        
        private string showProgressFormField;
        
        private string tabAnimationField;
        
        private string toolbarPositionField;
        
        private bool showHeaderField;
        
        private bool showToolbarField;
        
        private bool showPrintField;
        
        private bool showAlertMeField;
        
        private bool allowNewField;
        
        private bool allowDeleteField;
        
        private bool showSaveButtonField;
        
        private bool showUserLoginNameField;
        
        private bool showSaveAndExitButtonField;
        
        private bool showCancelButtonField;
        
        private bool showAttachmentsField;
        
        private bool toolbarImageOnlyField;
        
        private bool toolbarTooltipsField;
        
        private bool saveLocalizationsField;
        
        private string localizationsUrlField;
        
        private bool markRequiredFieldsField;
        
        private string requiredFieldBorderColorField;
        
        private string validateScriptField;
        
        private bool asyncValidationField;
        
        private bool asyncLoadCompletedField;
        
        private string loadCompletedScriptField;
        
        private bool asyncSaveCompletedField;
        
        private string saveCompletedScriptField;
        
        private bool asyncDeleteCompletedField;
        
        private string deleteCompletedScriptField;
        
        private string cancelScriptField;
        
        private string formDesignLoadedScriptField;
        
        private ListItemValue[] iconsField;
        
        private ListItemValue[] translationsField;
        
        private double fontSizeField;

        private string fontFamilyField;
        
        private FormControl[] controlsField;

        private string helpPageField;
        
        private string printControlsField;
        
        private string printHeadersField;
        
        private string printTemplateField;
        
        private string printCaptionField;
        
        private string pFVersionField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public List MossList {
            get {
                return this.mossListField;
            }
            set {
                this.mossListField = value;
                this.RaisePropertyChanged("MossList");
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
        [System.Xml.Serialization.XmlElementAttribute()]
        public string CustomizationId {
            get {
                return this.customizationIdField;
            }
            set {
                this.customizationIdField = value;
                this.RaisePropertyChanged("CustomizationId");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Condition {
            get {
                return this.conditionField;
            }
            set {
                this.conditionField = value;
                this.RaisePropertyChanged("Condition");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Metadata {
            get {
                return this.metadataField;
            }
            set {
                this.metadataField = value;
                this.RaisePropertyChanged("Metadata");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ContentType {
            get {
                return this.contentTypeField;
            }
            set {
                this.contentTypeField = value;
                this.RaisePropertyChanged("ContentType");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public WebServiceCall[] WebServiceCalls {
            get {
                return this.webServiceCallsField;
            }
            set {
                this.webServiceCallsField = value;
                this.RaisePropertyChanged("WebServiceCalls");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public SQLQuery[] SQLQueries {
            get {
                return this.sQLQueriesField;
            }
            set {
                this.sQLQueriesField = value;
                this.RaisePropertyChanged("SQLQueries");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public ListQuery[] ListQueries {
            get {
                return this.listQueriesField;
            }
            set {
                this.listQueriesField = value;
                this.RaisePropertyChanged("ListQueries");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public FormTab[] Tabs {
            get {
                return this.tabsField;
            }
            set {
                this.tabsField = value;
                this.RaisePropertyChanged("Tabs");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string HAlign {
            get {
                return this.hAlignField;
            }
            set {
                this.hAlignField = value;
                this.RaisePropertyChanged("HAlign");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Header {
            get {
                return this.headerField;
            }
            set {
                this.headerField = value;
                this.RaisePropertyChanged("Header");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ListTitle {
            get {
                return this.listTitleField;
            }
            set {
                this.listTitleField = value;
                this.RaisePropertyChanged("ListTitle");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Includes {
            get {
                return this.includesField;
            }
            set {
                this.includesField = value;
                this.RaisePropertyChanged("Includes");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public int Height {
            get {
                return this.heightField;
            }
            set {
                this.heightField = value;
                this.RaisePropertyChanged("Height");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public int Width {
            get {
                return this.widthField;
            }
            set {
                this.widthField = value;
                this.RaisePropertyChanged("Width");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Culture {
            get {
                return this.cultureField;
            }
            set {
                this.cultureField = value;
                this.RaisePropertyChanged("Culture");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Calendar {
            get {
                return this.calendarField;
            }
            set {
                this.calendarField = value;
                this.RaisePropertyChanged("Calendar");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool RTL {
            get {
                return this.rTLField;
            }
            set {
                this.rTLField = value;
                this.RaisePropertyChanged("RTL");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ShowProgressForm {
            get {
                return this.showProgressFormField;
            }
            set {
                this.showProgressFormField = value;
                this.RaisePropertyChanged("ShowProgressForm");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string TabAnimation {
            get {
                return this.tabAnimationField;
            }
            set {
                this.tabAnimationField = value;
                this.RaisePropertyChanged("TabAnimation");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ToolbarPosition {
            get {
                return this.toolbarPositionField;
            }
            set {
                this.toolbarPositionField = value;
                this.RaisePropertyChanged("ToolbarPosition");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowHeader {
            get {
                return this.showHeaderField;
            }
            set {
                this.showHeaderField = value;
                this.RaisePropertyChanged("ShowHeader");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowToolbar {
            get {
                return this.showToolbarField;
            }
            set {
                this.showToolbarField = value;
                this.RaisePropertyChanged("ShowToolbar");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowPrint {
            get {
                return this.showPrintField;
            }
            set {
                this.showPrintField = value;
                this.RaisePropertyChanged("ShowPrint");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowAlertMe {
            get {
                return this.showAlertMeField;
            }
            set {
                this.showAlertMeField = value;
                this.RaisePropertyChanged("ShowAlertMe");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool AllowNew {
            get {
                return this.allowNewField;
            }
            set {
                this.allowNewField = value;
                this.RaisePropertyChanged("AllowNew");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool AllowDelete {
            get {
                return this.allowDeleteField;
            }
            set {
                this.allowDeleteField = value;
                this.RaisePropertyChanged("AllowDelete");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowSaveButton {
            get {
                return this.showSaveButtonField;
            }
            set {
                this.showSaveButtonField = value;
                this.RaisePropertyChanged("ShowSaveButton");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowUserLoginName {
            get {
                return this.showUserLoginNameField;
            }
            set {
                this.showUserLoginNameField = value;
                this.RaisePropertyChanged("ShowUserLoginName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowSaveAndExitButton {
            get {
                return this.showSaveAndExitButtonField;
            }
            set {
                this.showSaveAndExitButtonField = value;
                this.RaisePropertyChanged("ShowSaveAndExitButton");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowCancelButton {
            get {
                return this.showCancelButtonField;
            }
            set {
                this.showCancelButtonField = value;
                this.RaisePropertyChanged("ShowCancelButton");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowAttachments {
            get {
                return this.showAttachmentsField;
            }
            set {
                this.showAttachmentsField = value;
                this.RaisePropertyChanged("ShowAttachments");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ToolbarImageOnly {
            get {
                return this.toolbarImageOnlyField;
            }
            set {
                this.toolbarImageOnlyField = value;
                this.RaisePropertyChanged("ToolbarImageOnly");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool ToolbarTooltips {
            get {
                return this.toolbarTooltipsField;
            }
            set {
                this.toolbarTooltipsField = value;
                this.RaisePropertyChanged("ToolbarTooltips");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool SaveLocalizations {
            get {
                return this.saveLocalizationsField;
            }
            set {
                this.saveLocalizationsField = value;
                this.RaisePropertyChanged("SaveLocalizations");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string LocalizationsUrl {
            get {
                return this.localizationsUrlField;
            }
            set {
                this.localizationsUrlField = value;
                this.RaisePropertyChanged("LocalizationsUrl");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool MarkRequiredFields {
            get {
                return this.markRequiredFieldsField;
            }
            set {
                this.markRequiredFieldsField = value;
                this.RaisePropertyChanged("MarkRequiredFields");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string RequiredFieldBorderColor {
            get {
                return this.requiredFieldBorderColorField;
            }
            set {
                this.requiredFieldBorderColorField = value;
                this.RaisePropertyChanged("RequiredFieldBorderColor");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ValidateScript {
            get {
                return this.validateScriptField;
            }
            set {
                this.validateScriptField = value;
                this.RaisePropertyChanged("ValidateScript");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool AsyncValidation {
            get {
                return this.asyncValidationField;
            }
            set {
                this.asyncValidationField = value;
                this.RaisePropertyChanged("AsyncValidation");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool AsyncLoadCompleted {
            get {
                return this.asyncLoadCompletedField;
            }
            set {
                this.asyncLoadCompletedField = value;
                this.RaisePropertyChanged("AsyncLoadCompleted");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string LoadCompletedScript {
            get {
                return this.loadCompletedScriptField;
            }
            set {
                this.loadCompletedScriptField = value;
                this.RaisePropertyChanged("LoadCompletedScript");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool AsyncSaveCompleted {
            get {
                return this.asyncSaveCompletedField;
            }
            set {
                this.asyncSaveCompletedField = value;
                this.RaisePropertyChanged("AsyncSaveCompleted");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string SaveCompletedScript {
            get {
                return this.saveCompletedScriptField;
            }
            set {
                this.saveCompletedScriptField = value;
                this.RaisePropertyChanged("SaveCompletedScript");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool AsyncDeleteCompleted {
            get {
                return this.asyncDeleteCompletedField;
            }
            set {
                this.asyncDeleteCompletedField = value;
                this.RaisePropertyChanged("AsyncDeleteCompleted");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string DeleteCompletedScript {
            get {
                return this.deleteCompletedScriptField;
            }
            set {
                this.deleteCompletedScriptField = value;
                this.RaisePropertyChanged("DeleteCompletedScript");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string CancelScript {
            get {
                return this.cancelScriptField;
            }
            set {
                this.cancelScriptField = value;
                this.RaisePropertyChanged("CancelScript");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string FormDesignLoadedScript {
            get {
                return this.formDesignLoadedScriptField;
            }
            set {
                this.formDesignLoadedScriptField = value;
                this.RaisePropertyChanged("FormDesignLoadedScript");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public ListItemValue[] Icons {
            get {
                return this.iconsField;
            }
            set {
                this.iconsField = value;
                this.RaisePropertyChanged("Icons");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public ListItemValue[] Translations {
            get {
                return this.translationsField;
            }
            set {
                this.translationsField = value;
                this.RaisePropertyChanged("Translations");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public double FontSize {
            get {
                return this.fontSizeField;
            }
            set {
                this.fontSizeField = value;
                this.RaisePropertyChanged("FontSize");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string FontFamily {
            get {
                return this.fontFamilyField;
            }
            set {
                this.fontFamilyField = value;
                this.RaisePropertyChanged("FontFamily");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public FormControl[] Controls {
            get {
                return this.controlsField;
            }
            set {
                this.controlsField = value;
                this.RaisePropertyChanged("Controls");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string HelpPage {
            get {
                return this.helpPageField;
            }
            set {
                this.helpPageField = value;
                this.RaisePropertyChanged("HelpPage");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string PrintControls {
            get {
                return this.printControlsField;
            }
            set {
                this.printControlsField = value;
                this.RaisePropertyChanged("PrintControls");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string PrintHeaders {
            get {
                return this.printHeadersField;
            }
            set {
                this.printHeadersField = value;
                this.RaisePropertyChanged("PrintHeaders");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string PrintTemplate {
            get {
                return this.printTemplateField;
            }
            set {
                this.printTemplateField = value;
                this.RaisePropertyChanged("PrintTemplate");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string PrintCaption {
            get {
                return this.printCaptionField;
            }
            set {
                this.printCaptionField = value;
                this.RaisePropertyChanged("PrintCaption");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string PFVersion {
            get {
                return this.pFVersionField;
            }
            set {
                this.pFVersionField = value;
                this.RaisePropertyChanged("PFVersion");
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
}
