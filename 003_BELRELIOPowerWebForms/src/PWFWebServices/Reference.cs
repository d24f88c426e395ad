namespace BELRELIO.PowerWebForms.PWFWebServices {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class ListItemResult {
        
        private string actionField;
        
        private ListItem listItemField;
        
        private string errorMessageField;
        
        public string Action {
            get {
                return this.actionField;
            }
            set {
                this.actionField = value;
            }
        }
        
        public ListItem ListItem {
            get {
                return this.listItemField;
            }
            set {
                this.listItemField = value;
            }
        }
        
        public string ErrorMessage {
            get {
                return this.errorMessageField;
            }
            set {
                this.errorMessageField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class ListItem {
        
        private ListItemValue[] valuesField;
        
        private string versionNoField;

        private string createdByField;
        private string createdDateField;
        private string modifiedByField;
        private string modifiedDateField;

        public ListItemValue[] Values {
            get {
                return this.valuesField;
            }
            set {
                this.valuesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string VersionNo {
            get {
                return this.versionNoField;
            }
            set {
                this.versionNoField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CreatedBy {
            get {
                return this.createdByField;
            }
            set {
                this.createdByField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CreatedDate {
            get {
                return this.createdDateField;
            }
            set {
                this.createdDateField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ModifiedBy {
            get {
                return this.modifiedByField;
            }
            set {
                this.modifiedByField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ModifiedDate {
            get {
                return this.modifiedDateField;
            }
            set {
                this.modifiedDateField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class ListItemValue {
        
        private string nameField;
        
        private string valueField;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlTextAttribute()]
        public string Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class StringResult {
        
        private string resultField;

        private string errorMessageField;

        public string Result {
            get {
                return this.resultField;
            }
            set {
                this.resultField = value;
            }
        }

        public string ErrorMessage {
            get {
                return this.errorMessageField;
            }
            set {
                this.errorMessageField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class ListCustomization {
        
        private int idField;
        
        private string listUrlField;
        
        private string listDisplayNameField;
        
        private string contentTypeNameField;
        
        private string conditionField;
        
        private string metadataField;
        
        public int Id {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
        
        public string ListUrl {
            get {
                return this.listUrlField;
            }
            set {
                this.listUrlField = value;
            }
        }
        
        public string ListDisplayName {
            get {
                return this.listDisplayNameField;
            }
            set {
                this.listDisplayNameField = value;
            }
        }
        
        public string ContentTypeName {
            get {
                return this.contentTypeNameField;
            }
            set {
                this.contentTypeNameField = value;
            }
        }
        
        public string Condition {
            get {
                return this.conditionField;
            }
            set {
                this.conditionField = value;
            }
        }
        
        public string Metadata {
            get {
                return this.metadataField;
            }
            set {
                this.metadataField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class AllCustomizationsResult {
        
        private string errorMessageField;
        
        private ListCustomization[] customizationsField;
        
        public string ErrorMessage {
            get {
                return this.errorMessageField;
            }
            set {
                this.errorMessageField = value;
            }
        }
        
        public ListCustomization[] Customizations {
            get {
                return this.customizationsField;
            }
            set {
                this.customizationsField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class ConfigurationProperty {

        private string nameField;
        
        private string descriptionField;
        
        private SerializeAsValues serializeAsField;
        
        private string staticValuesField;
        
        private bool multilineField;

        private object valueField;
        
        private bool isRequiredField;
        
        private bool isMultiPropertyField;
        
        private ConfigurationProperty[] propertiesField;
        
        private ConfigurationProperty[] propertyTemplateField;
        
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        public SerializeAsValues SerializeAs {
            get {
                return this.serializeAsField;
            }
            set {
                this.serializeAsField = value;
            }
        }
        
        public string StaticValues {
            get {
                return this.staticValuesField;
            }
            set {
                this.staticValuesField = value;
            }
        }
        
        public bool Multiline {
            get {
                return this.multilineField;
            }
            set {
                this.multilineField = value;
            }
        }

        public object Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
        
        public bool IsRequired {
            get {
                return this.isRequiredField;
            }
            set {
                this.isRequiredField = value;
            }
        }
        
        public bool IsMultiProperty {
            get {
                return this.isMultiPropertyField;
            }
            set {
                this.isMultiPropertyField = value;
            }
        }
        
        public ConfigurationProperty[] Properties {
            get {
                return this.propertiesField;
            }
            set {
                this.propertiesField = value;
            }
        }
        
        public ConfigurationProperty[] PropertyTemplate {
            get {
                return this.propertyTemplateField;
            }
            set {
                this.propertyTemplateField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class FormControl {

        private object tagField;

        private Field listPropertyField;

        private string nameField;
        
        private string valueField;
        
        private string controlTypeField;
        
        private bool notSavedField;
        
        private string targetFieldNameField;
        
        private string bDCInstanceField;
        
        private string bDCEntityNameField;
        
        private string bDCRelatedFieldField;
        
        private string bDCFieldNameField;
        
        private string bDCEntityNamespaceField;
        
        private string termSetIdField;
        
        private string anchorIdField;
        
        private bool isPathRenderedField;
        
        private string taxonomyHiddenFieldIdField;
        
        private string taxonomyHiddenFieldNameField;
        
        private bool isTaxonomyKeywordField;
        
        private bool termsForTaggingField;
        
        private string hyperlinkFormatField;
        
        private int gridRowField;
        
        private int gridColumnField;
        
        private int gridRowSpanField;
        
        private int gridColumnSpanField;
        
        private int marginField;
        
        private int widthField;
        
        private int heightField;
        
        private bool fontBoldField;
        
        private bool fontItalicsField;
        
        private bool textMultiLineField;
        
        private System.Nullable<double> fontSizeField;
        
        private string foreColorField;
        
        private string backColorField;
        
        private string cellBackColorField;
        
        private string hAlignmentField;
        
        private string vAlignmentField;
        
        private string extraConfigurationField;
        
        private ConfigurationProperty[] propertiesField;
        
        private string sectionField;
        
        private string textModeField;
        
        private bool isEnabledField;
        
        private bool isEnabledOnEditField;
        
        private string labelForControlField;
        
        private string defaultValueField;
        
        private bool isRequiredField;
        
        private bool isHiddenField;
        
        private bool isCalculatedField;
        
        private bool calculateForNewItemsOnlyField;
        
        private string calculationFormulaField;
        
        private string enabledFormulaField;
        
        private string visibilityFormulaField;
        
        private string lookup_EntityField;
        
        private string lookup_UrlField;
        
        private string lookup_SQLQueryField;
        
        private string lookup_WebServiceField;
        
        private string lookup_ListQueryField;
        
        private string lookup_ListIdField;
        
        private string lookup_ViewIdField;
        
        private SearchSpec[] lookup_CriteriaField;
        
        private string lookup_ConstraintSourceFieldNameField;
        
        private string lookup_ConstraintTargetFieldNameField;
        
        private string lookup_ConstraintQueryTypeField;
        
        private string lookup_DisplayFieldNameField;
        
        private string lookup_ValueFieldNameField;
        
        private string lookup_StaticValuesDefinitionField;
        
        private bool lookup_PreloadDataField;
        
        private bool lookup_AllowUserDefinedChoiceField;
        
        private bool dateTime_ShowTimePortionField;
        
        private bool people_AllowPeopleSelectionOnlyField;
        
        private string people_SpecificGroupToSelectFromField;
        
        private string people_FieldToShowField;
        
        private string detail_ListQueryNameField;
        
        private string valueChangeScriptField;
        
        private string value_PostUrlField;
        
        private string value_WebServiceNameField;
        
        private string value_SQLQueryField;
        
        private string value_SQLQueryFieldField;
        
        private string value_ListQueryFieldField;
        
        private string value_WebServiceFieldField;

        public object Tag {
            get {
                return this.tagField;
            }
            set {
                this.tagField = value;
            }
        }
        
        public Field ListProperty {
            get {
                return this.listPropertyField;
            }
            set {
                this.listPropertyField = value;
            }
        }

        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        public string Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
        
        public string ControlType {
            get {
                return this.controlTypeField;
            }
            set {
                this.controlTypeField = value;
            }
        }
        
        public bool NotSaved {
            get {
                return this.notSavedField;
            }
            set {
                this.notSavedField = value;
            }
        }
        
        public string TargetFieldName {
            get {
                return this.targetFieldNameField;
            }
            set {
                this.targetFieldNameField = value;
            }
        }
        
        public string BDCInstance {
            get {
                return this.bDCInstanceField;
            }
            set {
                this.bDCInstanceField = value;
            }
        }
        
        public string BDCEntityName {
            get {
                return this.bDCEntityNameField;
            }
            set {
                this.bDCEntityNameField = value;
            }
        }
        
        public string BDCRelatedField {
            get {
                return this.bDCRelatedFieldField;
            }
            set {
                this.bDCRelatedFieldField = value;
            }
        }
        
        public string BDCFieldName {
            get {
                return this.bDCFieldNameField;
            }
            set {
                this.bDCFieldNameField = value;
            }
        }
        
        public string BDCEntityNamespace {
            get {
                return this.bDCEntityNamespaceField;
            }
            set {
                this.bDCEntityNamespaceField = value;
            }
        }
        
        public string TermSetId {
            get {
                return this.termSetIdField;
            }
            set {
                this.termSetIdField = value;
            }
        }
        
        public string AnchorId {
            get {
                return this.anchorIdField;
            }
            set {
                this.anchorIdField = value;
            }
        }
        
        public bool IsPathRendered {
            get {
                return this.isPathRenderedField;
            }
            set {
                this.isPathRenderedField = value;
            }
        }
        
        public string TaxonomyHiddenFieldId {
            get {
                return this.taxonomyHiddenFieldIdField;
            }
            set {
                this.taxonomyHiddenFieldIdField = value;
            }
        }
        
        public string TaxonomyHiddenFieldName {
            get {
                return this.taxonomyHiddenFieldNameField;
            }
            set {
                this.taxonomyHiddenFieldNameField = value;
            }
        }
        
        public bool IsTaxonomyKeyword {
            get {
                return this.isTaxonomyKeywordField;
            }
            set {
                this.isTaxonomyKeywordField = value;
            }
        }
        
        public bool TermsForTagging {
            get {
                return this.termsForTaggingField;
            }
            set {
                this.termsForTaggingField = value;
            }
        }
        
        public string HyperlinkFormat {
            get {
                return this.hyperlinkFormatField;
            }
            set {
                this.hyperlinkFormatField = value;
            }
        }
        
        public int GridRow {
            get {
                return this.gridRowField;
            }
            set {
                this.gridRowField = value;
            }
        }
        
        public int GridColumn {
            get {
                return this.gridColumnField;
            }
            set {
                this.gridColumnField = value;
            }
        }
        
        public int GridRowSpan {
            get {
                return this.gridRowSpanField;
            }
            set {
                this.gridRowSpanField = value;
            }
        }
        
        public int GridColumnSpan {
            get {
                return this.gridColumnSpanField;
            }
            set {
                this.gridColumnSpanField = value;
            }
        }
        
        public int Margin {
            get {
                return this.marginField;
            }
            set {
                this.marginField = value;
            }
        }
        
        public int Width {
            get {
                return this.widthField;
            }
            set {
                this.widthField = value;
            }
        }
        
        public int Height {
            get {
                return this.heightField;
            }
            set {
                this.heightField = value;
            }
        }
        
        public bool FontBold {
            get {
                return this.fontBoldField;
            }
            set {
                this.fontBoldField = value;
            }
        }
        
        public bool FontItalics {
            get {
                return this.fontItalicsField;
            }
            set {
                this.fontItalicsField = value;
            }
        }
        
        public bool TextMultiLine {
            get {
                return this.textMultiLineField;
            }
            set {
                this.textMultiLineField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public System.Nullable<double> FontSize {
            get {
                return this.fontSizeField;
            }
            set {
                this.fontSizeField = value;
            }
        }
        
        public string ForeColor {
            get {
                return this.foreColorField;
            }
            set {
                this.foreColorField = value;
            }
        }
        
        public string BackColor {
            get {
                return this.backColorField;
            }
            set {
                this.backColorField = value;
            }
        }
        
        public string CellBackColor {
            get {
                return this.cellBackColorField;
            }
            set {
                this.cellBackColorField = value;
            }
        }
        
        public string HAlignment {
            get {
                return this.hAlignmentField;
            }
            set {
                this.hAlignmentField = value;
            }
        }
        
        public string VAlignment {
            get {
                return this.vAlignmentField;
            }
            set {
                this.vAlignmentField = value;
            }
        }
        
        public string ExtraConfiguration {
            get {
                return this.extraConfigurationField;
            }
            set {
                this.extraConfigurationField = value;
            }
        }
        
        public ConfigurationProperty[] Properties {
            get {
                return this.propertiesField;
            }
            set {
                this.propertiesField = value;
            }
        }
        
        public string Section {
            get {
                return this.sectionField;
            }
            set {
                this.sectionField = value;
            }
        }
        
        public string TextMode {
            get {
                return this.textModeField;
            }
            set {
                this.textModeField = value;
            }
        }
        
        public bool IsEnabled {
            get {
                return this.isEnabledField;
            }
            set {
                this.isEnabledField = value;
            }
        }
        
        public bool IsEnabledOnEdit {
            get {
                return this.isEnabledOnEditField;
            }
            set {
                this.isEnabledOnEditField = value;
            }
        }
        
        public string LabelForControl {
            get {
                return this.labelForControlField;
            }
            set {
                this.labelForControlField = value;
            }
        }
        
        public string DefaultValue {
            get {
                return this.defaultValueField;
            }
            set {
                this.defaultValueField = value;
            }
        }
        
        public bool IsRequired {
            get {
                return this.isRequiredField;
            }
            set {
                this.isRequiredField = value;
            }
        }
        
        public bool IsHidden {
            get {
                return this.isHiddenField;
            }
            set {
                this.isHiddenField = value;
            }
        }
        
        public bool IsCalculated {
            get {
                return this.isCalculatedField;
            }
            set {
                this.isCalculatedField = value;
            }
        }
        
        public bool CalculateForNewItemsOnly {
            get {
                return this.calculateForNewItemsOnlyField;
            }
            set {
                this.calculateForNewItemsOnlyField = value;
            }
        }
        
        public string CalculationFormula {
            get {
                return this.calculationFormulaField;
            }
            set {
                this.calculationFormulaField = value;
            }
        }
        
        public string EnabledFormula {
            get {
                return this.enabledFormulaField;
            }
            set {
                this.enabledFormulaField = value;
            }
        }
        
        public string VisibilityFormula {
            get {
                return this.visibilityFormulaField;
            }
            set {
                this.visibilityFormulaField = value;
            }
        }
        
        public string Lookup_Entity {
            get {
                return this.lookup_EntityField;
            }
            set {
                this.lookup_EntityField = value;
            }
        }
        
        public string Lookup_Url {
            get {
                return this.lookup_UrlField;
            }
            set {
                this.lookup_UrlField = value;
            }
        }
        
        public string Lookup_SQLQuery {
            get {
                return this.lookup_SQLQueryField;
            }
            set {
                this.lookup_SQLQueryField = value;
            }
        }
        
        public string Lookup_WebService {
            get {
                return this.lookup_WebServiceField;
            }
            set {
                this.lookup_WebServiceField = value;
            }
        }
        
        public string Lookup_ListQuery {
            get {
                return this.lookup_ListQueryField;
            }
            set {
                this.lookup_ListQueryField = value;
            }
        }
        
        public string Lookup_ListId {
            get {
                return this.lookup_ListIdField;
            }
            set {
                this.lookup_ListIdField = value;
            }
        }
        
        public string Lookup_ViewId {
            get {
                return this.lookup_ViewIdField;
            }
            set {
                this.lookup_ViewIdField = value;
            }
        }
        
        public SearchSpec[] Lookup_Criteria {
            get {
                return this.lookup_CriteriaField;
            }
            set {
                this.lookup_CriteriaField = value;
            }
        }
        
        public string Lookup_ConstraintSourceFieldName {
            get {
                return this.lookup_ConstraintSourceFieldNameField;
            }
            set {
                this.lookup_ConstraintSourceFieldNameField = value;
            }
        }
        
        public string Lookup_ConstraintTargetFieldName {
            get {
                return this.lookup_ConstraintTargetFieldNameField;
            }
            set {
                this.lookup_ConstraintTargetFieldNameField = value;
            }
        }
        
        public string Lookup_ConstraintQueryType {
            get {
                return this.lookup_ConstraintQueryTypeField;
            }
            set {
                this.lookup_ConstraintQueryTypeField = value;
            }
        }
        
        public string Lookup_DisplayFieldName {
            get {
                return this.lookup_DisplayFieldNameField;
            }
            set {
                this.lookup_DisplayFieldNameField = value;
            }
        }
        
        public string Lookup_ValueFieldName {
            get {
                return this.lookup_ValueFieldNameField;
            }
            set {
                this.lookup_ValueFieldNameField = value;
            }
        }
        
        public string Lookup_StaticValuesDefinition {
            get {
                return this.lookup_StaticValuesDefinitionField;
            }
            set {
                this.lookup_StaticValuesDefinitionField = value;
            }
        }
        
        public bool Lookup_PreloadData {
            get {
                return this.lookup_PreloadDataField;
            }
            set {
                this.lookup_PreloadDataField = value;
            }
        }
        
        public bool Lookup_AllowUserDefinedChoice {
            get {
                return this.lookup_AllowUserDefinedChoiceField;
            }
            set {
                this.lookup_AllowUserDefinedChoiceField = value;
            }
        }
        
        public bool DateTime_ShowTimePortion {
            get {
                return this.dateTime_ShowTimePortionField;
            }
            set {
                this.dateTime_ShowTimePortionField = value;
            }
        }
        
        public bool People_AllowPeopleSelectionOnly {
            get {
                return this.people_AllowPeopleSelectionOnlyField;
            }
            set {
                this.people_AllowPeopleSelectionOnlyField = value;
            }
        }
        
        public string People_SpecificGroupToSelectFrom {
            get {
                return this.people_SpecificGroupToSelectFromField;
            }
            set {
                this.people_SpecificGroupToSelectFromField = value;
            }
        }
        
        public string People_FieldToShow {
            get {
                return this.people_FieldToShowField;
            }
            set {
                this.people_FieldToShowField = value;
            }
        }
        
        public string Detail_ListQueryName {
            get {
                return this.detail_ListQueryNameField;
            }
            set {
                this.detail_ListQueryNameField = value;
            }
        }
        
        public string ValueChangeScript {
            get {
                return this.valueChangeScriptField;
            }
            set {
                this.valueChangeScriptField = value;
            }
        }
        
        public string Value_PostUrl {
            get {
                return this.value_PostUrlField;
            }
            set {
                this.value_PostUrlField = value;
            }
        }
        
        public string Value_WebServiceName {
            get {
                return this.value_WebServiceNameField;
            }
            set {
                this.value_WebServiceNameField = value;
            }
        }
        
        public string Value_SQLQuery {
            get {
                return this.value_SQLQueryField;
            }
            set {
                this.value_SQLQueryField = value;
            }
        }
        
        public string Value_SQLQueryField {
            get {
                return this.value_SQLQueryFieldField;
            }
            set {
                this.value_SQLQueryFieldField = value;
            }
        }
        
        public string Value_ListQueryField {
            get {
                return this.value_ListQueryFieldField;
            }
            set {
                this.value_ListQueryFieldField = value;
            }
        }
        
        public string Value_WebServiceField {
            get {
                return this.value_WebServiceFieldField;
            }
            set {
                this.value_WebServiceFieldField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class Field {
        
        private string descriptionField;
        
        private string[] choicesField;
        
        private BDCField bDCFieldField;
        
        private string idField;
        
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
        
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        public string[] Choices {
            get {
                return this.choicesField;
            }
            set {
                this.choicesField = value;
            }
        }
        
        public BDCField BDCField {
            get {
                return this.bDCFieldField;
            }
            set {
                this.bDCFieldField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ID {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Type {
            get {
                return this.typeField;
            }
            set {
                this.typeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool ReadOnly {
            get {
                return this.readOnlyField;
            }
            set {
                this.readOnlyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool Hidden {
            get {
                return this.hiddenField;
            }
            set {
                this.hiddenField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string DisplayName {
            get {
                return this.displayNameField;
            }
            set {
                this.displayNameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Group {
            get {
                return this.groupField;
            }
            set {
                this.groupField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Format {
            get {
                return this.formatField;
            }
            set {
                this.formatField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool Percentage {
            get {
                return this.percentageField;
            }
            set {
                this.percentageField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool Required {
            get {
                return this.requiredField;
            }
            set {
                this.requiredField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LookupListId {
            get {
                return this.lookupListIdField;
            }
            set {
                this.lookupListIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LookupShowField {
            get {
                return this.lookupShowFieldField;
            }
            set {
                this.lookupShowFieldField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string UserSelectionMode {
            get {
                return this.userSelectionModeField;
            }
            set {
                this.userSelectionModeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string UserSelectionScope {
            get {
                return this.userSelectionScopeField;
            }
            set {
                this.userSelectionScopeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool FillInChoices {
            get {
                return this.fillInChoicesField;
            }
            set {
                this.fillInChoicesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool RichText {
            get {
                return this.richTextField;
            }
            set {
                this.richTextField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string RichTextMode {
            get {
                return this.richTextModeField;
            }
            set {
                this.richTextModeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string DefaultValue {
            get {
                return this.defaultValueField;
            }
            set {
                this.defaultValueField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool AllowMultiple {
            get {
                return this.allowMultipleField;
            }
            set {
                this.allowMultipleField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool AppendText {
            get {
                return this.appendTextField;
            }
            set {
                this.appendTextField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string TermSetId {
            get {
                return this.termSetIdField;
            }
            set {
                this.termSetIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string AnchorId {
            get {
                return this.anchorIdField;
            }
            set {
                this.anchorIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string TaxonomyHiddenFieldId {
            get {
                return this.taxonomyHiddenFieldIdField;
            }
            set {
                this.taxonomyHiddenFieldIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsTaxonomyKeyword {
            get {
                return this.isTaxonomyKeywordField;
            }
            set {
                this.isTaxonomyKeywordField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool TermsForTagging {
            get {
                return this.termsForTaggingField;
            }
            set {
                this.termsForTaggingField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsPathRendered {
            get {
                return this.isPathRenderedField;
            }
            set {
                this.isPathRenderedField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class BDCField {
        
        private string systemInstanceField;
        
        private string entityNameField;
        
        private string relatedFieldField;
        
        private string bDCFieldNameField;
        
        private string[] relatedLookupSPFieldNamesField;
        
        private string[] relatedLookupBDCFieldNamesField;
        
        private string entityNamespaceField;
        
        public string SystemInstance {
            get {
                return this.systemInstanceField;
            }
            set {
                this.systemInstanceField = value;
            }
        }
        
        public string EntityName {
            get {
                return this.entityNameField;
            }
            set {
                this.entityNameField = value;
            }
        }
        
        public string RelatedField {
            get {
                return this.relatedFieldField;
            }
            set {
                this.relatedFieldField = value;
            }
        }
        
        public string BDCFieldName {
            get {
                return this.bDCFieldNameField;
            }
            set {
                this.bDCFieldNameField = value;
            }
        }
        
        public string[] RelatedLookupSPFieldNames {
            get {
                return this.relatedLookupSPFieldNamesField;
            }
            set {
                this.relatedLookupSPFieldNamesField = value;
            }
        }
        
        public string[] RelatedLookupBDCFieldNames {
            get {
                return this.relatedLookupBDCFieldNamesField;
            }
            set {
                this.relatedLookupBDCFieldNamesField = value;
            }
        }
        
        public string EntityNamespace {
            get {
                return this.entityNamespaceField;
            }
            set {
                this.entityNamespaceField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class SearchSpec {
        
        private bool leftParenthesisField;
        
        private bool rightParenthesisField;
        
        private string fieldNameField;
        
        private string fieldValueField;
        
        private string operatorField;
        
        private string typeField;
        
        private string clauseField;
        
        private bool ignoreBlankField;

        private int maxCountForInOperatorField;

        public bool LeftParenthesis {
            get {
                return this.leftParenthesisField;
            }
            set {
                this.leftParenthesisField = value;
            }
        }
        
        public bool RightParenthesis {
            get {
                return this.rightParenthesisField;
            }
            set {
                this.rightParenthesisField = value;
            }
        }
        
        public string FieldName {
            get {
                return this.fieldNameField;
            }
            set {
                this.fieldNameField = value;
            }
        }
        
        public string FieldValue {
            get {
                return this.fieldValueField;
            }
            set {
                this.fieldValueField = value;
            }
        }
        
        public string Operator {
            get {
                return this.operatorField;
            }
            set {
                this.operatorField = value;
            }
        }
        
        public string Type {
            get {
                return this.typeField;
            }
            set {
                this.typeField = value;
            }
        }
        
        public string Clause {
            get {
                return this.clauseField;
            }
            set {
                this.clauseField = value;
            }
        }
        
        public bool IgnoreBlank {
            get {
                return this.ignoreBlankField;
            }
            set {
                this.ignoreBlankField = value;
            }
        }
        
        public int MaxCountForInOperator {
            get {
                return this.maxCountForInOperatorField;
            }
            set {
                this.maxCountForInOperatorField = value;
            }
        }
    }
}
