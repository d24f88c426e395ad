using System;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms.PWFWebServices
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://forms-services.example/")]
    public class FormTemplate
    {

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

        public List MossList
        {
            get
            {
                return this.mossListField;
            }
            set
            {
                this.mossListField = value;
            }
        }

        public User CurrentUser
        {
            get
            {
                return this.currentUserField;
            }
            set
            {
                this.currentUserField = value;
            }
        }

        public string CustomizationId
        {
            get
            {
                return this.customizationIdField;
            }
            set
            {
                this.customizationIdField = value;
            }
        }

        public string Condition
        {
            get
            {
                return this.conditionField;
            }
            set
            {
                this.conditionField = value;
            }
        }

        public string Metadata
        {
            get
            {
                return this.metadataField;
            }
            set
            {
                this.metadataField = value;
            }
        }

        public string ContentType
        {
            get
            {
                return this.contentTypeField;
            }
            set
            {
                this.contentTypeField = value;
            }
        }

        public WebServiceCall[] WebServiceCalls
        {
            get
            {
                return this.webServiceCallsField;
            }
            set
            {
                this.webServiceCallsField = value;
            }
        }

        public SQLQuery[] SQLQueries
        {
            get
            {
                return this.sQLQueriesField;
            }
            set
            {
                this.sQLQueriesField = value;
            }
        }

        public ListQuery[] ListQueries
        {
            get
            {
                return this.listQueriesField;
            }
            set
            {
                this.listQueriesField = value;
            }
        }

        public FormTab[] Tabs
        {
            get
            {
                return this.tabsField;
            }
            set
            {
                this.tabsField = value;
            }
        }

        public string HAlign
        {
            get
            {
                return this.hAlignField;
            }
            set
            {
                this.hAlignField = value;
            }
        }

        public string Header
        {
            get
            {
                return this.headerField;
            }
            set
            {
                this.headerField = value;
            }
        }

        public string ListTitle
        {
            get
            {
                return this.listTitleField;
            }
            set
            {
                this.listTitleField = value;
            }
        }

        public string Includes
        {
            get
            {
                return this.includesField;
            }
            set
            {
                this.includesField = value;
            }
        }

        public int Height
        {
            get
            {
                return this.heightField;
            }
            set
            {
                this.heightField = value;
            }
        }

        public int Width
        {
            get
            {
                return this.widthField;
            }
            set
            {
                this.widthField = value;
            }
        }

        public string Culture
        {
            get
            {
                return this.cultureField;
            }
            set
            {
                this.cultureField = value;
            }
        }

        public string Calendar
        {
            get
            {
                return this.calendarField;
            }
            set
            {
                this.calendarField = value;
            }
        }

        public bool RTL
        {
            get
            {
                return this.rTLField;
            }
            set
            {
                this.rTLField = value;
            }
        }

        public string ShowProgressForm
        {
            get
            {
                return this.showProgressFormField;
            }
            set
            {
                this.showProgressFormField = value;
            }
        }

        public string TabAnimation
        {
            get
            {
                return this.tabAnimationField;
            }
            set
            {
                this.tabAnimationField = value;
            }
        }

        public string ToolbarPosition
        {
            get
            {
                return this.toolbarPositionField;
            }
            set
            {
                this.toolbarPositionField = value;
            }
        }

        public bool ShowHeader
        {
            get
            {
                return this.showHeaderField;
            }
            set
            {
                this.showHeaderField = value;
            }
        }

        public bool ShowToolbar
        {
            get
            {
                return this.showToolbarField;
            }
            set
            {
                this.showToolbarField = value;
            }
        }

        public bool ShowPrint
        {
            get
            {
                return this.showPrintField;
            }
            set
            {
                this.showPrintField = value;
            }
        }

        public bool ShowAlertMe
        {
            get
            {
                return this.showAlertMeField;
            }
            set
            {
                this.showAlertMeField = value;
            }
        }

        public bool AllowNew
        {
            get
            {
                return this.allowNewField;
            }
            set
            {
                this.allowNewField = value;
            }
        }

        public bool AllowDelete
        {
            get
            {
                return this.allowDeleteField;
            }
            set
            {
                this.allowDeleteField = value;
            }
        }

        public bool ShowSaveButton
        {
            get
            {
                return this.showSaveButtonField;
            }
            set
            {
                this.showSaveButtonField = value;
            }
        }

        public bool ShowUserLoginName
        {
            get
            {
                return this.showUserLoginNameField;
            }
            set
            {
                this.showUserLoginNameField = value;
            }
        }

        public bool ShowSaveAndExitButton
        {
            get
            {
                return this.showSaveAndExitButtonField;
            }
            set
            {
                this.showSaveAndExitButtonField = value;
            }
        }

        public bool ShowCancelButton
        {
            get
            {
                return this.showCancelButtonField;
            }
            set
            {
                this.showCancelButtonField = value;
            }
        }

        public bool ShowAttachments
        {
            get
            {
                return this.showAttachmentsField;
            }
            set
            {
                this.showAttachmentsField = value;
            }
        }

        public bool ToolbarImageOnly
        {
            get
            {
                return this.toolbarImageOnlyField;
            }
            set
            {
                this.toolbarImageOnlyField = value;
            }
        }

        public bool ToolbarTooltips
        {
            get
            {
                return this.toolbarTooltipsField;
            }
            set
            {
                this.toolbarTooltipsField = value;
            }
        }

        public bool SaveLocalizations
        {
            get
            {
                return this.saveLocalizationsField;
            }
            set
            {
                this.saveLocalizationsField = value;
            }
        }

        public string LocalizationsUrl
        {
            get
            {
                return this.localizationsUrlField;
            }
            set
            {
                this.localizationsUrlField = value;
            }
        }

        public bool MarkRequiredFields
        {
            get
            {
                return this.markRequiredFieldsField;
            }
            set
            {
                this.markRequiredFieldsField = value;
            }
        }

        public string RequiredFieldBorderColor
        {
            get
            {
                return this.requiredFieldBorderColorField;
            }
            set
            {
                this.requiredFieldBorderColorField = value;
            }
        }

        public string ValidateScript
        {
            get
            {
                return this.validateScriptField;
            }
            set
            {
                this.validateScriptField = value;
            }
        }

        public bool AsyncValidation
        {
            get
            {
                return this.asyncValidationField;
            }
            set
            {
                this.asyncValidationField = value;
            }
        }

        public bool AsyncLoadCompleted
        {
            get
            {
                return this.asyncLoadCompletedField;
            }
            set
            {
                this.asyncLoadCompletedField = value;
            }
        }

        public string LoadCompletedScript
        {
            get
            {
                return this.loadCompletedScriptField;
            }
            set
            {
                this.loadCompletedScriptField = value;
            }
        }

        public bool AsyncSaveCompleted
        {
            get
            {
                return this.asyncSaveCompletedField;
            }
            set
            {
                this.asyncSaveCompletedField = value;
            }
        }

        public string SaveCompletedScript
        {
            get
            {
                return this.saveCompletedScriptField;
            }
            set
            {
                this.saveCompletedScriptField = value;
            }
        }

        public bool AsyncDeleteCompleted
        {
            get
            {
                return this.asyncDeleteCompletedField;
            }
            set
            {
                this.asyncDeleteCompletedField = value;
            }
        }

        public string DeleteCompletedScript
        {
            get
            {
                return this.deleteCompletedScriptField;
            }
            set
            {
                this.deleteCompletedScriptField = value;
            }
        }

        public string CancelScript
        {
            get
            {
                return this.cancelScriptField;
            }
            set
            {
                this.cancelScriptField = value;
            }
        }

        public string FormDesignLoadedScript
        {
            get
            {
                return this.formDesignLoadedScriptField;
            }
            set
            {
                this.formDesignLoadedScriptField = value;
            }
        }

        public ListItemValue[] Icons
        {
            get
            {
                return this.iconsField;
            }
            set
            {
                this.iconsField = value;
            }
        }

        public ListItemValue[] Translations
        {
            get
            {
                return this.translationsField;
            }
            set
            {
                this.translationsField = value;
            }
        }

        public double FontSize
        {
            get
            {
                return this.fontSizeField;
            }
            set
            {
                this.fontSizeField = value;
            }
        }

        public string FontFamily
        {
            get
            {
                return this.fontFamilyField;
            }
            set
            {
                this.fontFamilyField = value;
            }
        }

        public FormControl[] Controls
        {
            get
            {
                return this.controlsField;
            }
            set
            {
                this.controlsField = value;
            }
        }

        public string HelpPage
        {
            get
            {
                return this.helpPageField;
            }
            set
            {
                this.helpPageField = value;
            }
        }

        public string PrintControls
        {
            get
            {
                return this.printControlsField;
            }
            set
            {
                this.printControlsField = value;
            }
        }

        public string PrintHeaders
        {
            get
            {
                return this.printHeadersField;
            }
            set
            {
                this.printHeadersField = value;
            }
        }

        public string PrintTemplate
        {
            get
            {
                return this.printTemplateField;
            }
            set
            {
                this.printTemplateField = value;
            }
        }

        public string PrintCaption
        {
            get
            {
                return this.printCaptionField;
            }
            set
            {
                this.printCaptionField = value;
            }
        }

        public string PFVersion
        {
            get
            {
                return this.pFVersionField;
            }
            set
            {
                this.pFVersionField = value;
            }
        }
    }
}
