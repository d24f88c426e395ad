namespace BELRELIO.PowerForms.Lib.WSData {
    
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class FormControl : object, System.ComponentModel.INotifyPropertyChanged {
        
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
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public object Tag {
            get {
                return this.tagField;
            }
            set {
                this.tagField = value;
                this.RaisePropertyChanged("Tag");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public Field ListProperty {
            get {
                return this.listPropertyField;
            }
            set {
                this.listPropertyField = value;
                this.RaisePropertyChanged("ListProperty");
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
        public string Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
                this.RaisePropertyChanged("Value");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ControlType {
            get {
                return this.controlTypeField;
            }
            set {
                this.controlTypeField = value;
                this.RaisePropertyChanged("ControlType");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool NotSaved {
            get {
                return this.notSavedField;
            }
            set {
                this.notSavedField = value;
                this.RaisePropertyChanged("NotSaved");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string TargetFieldName {
            get {
                return this.targetFieldNameField;
            }
            set {
                this.targetFieldNameField = value;
                this.RaisePropertyChanged("TargetFieldName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string BDCInstance {
            get {
                return this.bDCInstanceField;
            }
            set {
                this.bDCInstanceField = value;
                this.RaisePropertyChanged("BDCInstance");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string BDCEntityName {
            get {
                return this.bDCEntityNameField;
            }
            set {
                this.bDCEntityNameField = value;
                this.RaisePropertyChanged("BDCEntityName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string BDCRelatedField {
            get {
                return this.bDCRelatedFieldField;
            }
            set {
                this.bDCRelatedFieldField = value;
                this.RaisePropertyChanged("BDCRelatedField");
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
        [System.Xml.Serialization.XmlElementAttribute()]
        public string BDCEntityNamespace {
            get {
                return this.bDCEntityNamespaceField;
            }
            set {
                this.bDCEntityNamespaceField = value;
                this.RaisePropertyChanged("BDCEntityNamespace");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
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
        [System.Xml.Serialization.XmlElementAttribute()]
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
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool IsPathRendered {
            get {
                return this.isPathRenderedField;
            }
            set {
                this.isPathRenderedField = value;
                this.RaisePropertyChanged("IsPathRendered");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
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
        [System.Xml.Serialization.XmlElementAttribute()]
        public string TaxonomyHiddenFieldName {
            get {
                return this.taxonomyHiddenFieldNameField;
            }
            set {
                this.taxonomyHiddenFieldNameField = value;
                this.RaisePropertyChanged("TaxonomyHiddenFieldName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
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
        [System.Xml.Serialization.XmlElementAttribute()]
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
        [System.Xml.Serialization.XmlElementAttribute()]
        public string HyperlinkFormat {
            get {
                return this.hyperlinkFormatField;
            }
            set {
                this.hyperlinkFormatField = value;
                this.RaisePropertyChanged("HyperlinkFormat");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public int GridRow {
            get {
                return this.gridRowField;
            }
            set {
                this.gridRowField = value;
                this.RaisePropertyChanged("GridRow");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public int GridColumn {
            get {
                return this.gridColumnField;
            }
            set {
                this.gridColumnField = value;
                this.RaisePropertyChanged("GridColumn");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public int GridRowSpan {
            get {
                return this.gridRowSpanField;
            }
            set {
                this.gridRowSpanField = value;
                this.RaisePropertyChanged("GridRowSpan");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public int GridColumnSpan {
            get {
                return this.gridColumnSpanField;
            }
            set {
                this.gridColumnSpanField = value;
                this.RaisePropertyChanged("GridColumnSpan");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public int Margin {
            get {
                return this.marginField;
            }
            set {
                this.marginField = value;
                this.RaisePropertyChanged("Margin");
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
        public bool FontBold {
            get {
                return this.fontBoldField;
            }
            set {
                this.fontBoldField = value;
                this.RaisePropertyChanged("FontBold");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool FontItalics {
            get {
                return this.fontItalicsField;
            }
            set {
                this.fontItalicsField = value;
                this.RaisePropertyChanged("FontItalics");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool TextMultiLine {
            get {
                return this.textMultiLineField;
            }
            set {
                this.textMultiLineField = value;
                this.RaisePropertyChanged("TextMultiLine");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public System.Nullable<double> FontSize {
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
        public string ForeColor {
            get {
                return this.foreColorField;
            }
            set {
                this.foreColorField = value;
                this.RaisePropertyChanged("ForeColor");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string BackColor {
            get {
                return this.backColorField;
            }
            set {
                this.backColorField = value;
                this.RaisePropertyChanged("BackColor");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string CellBackColor {
            get {
                return this.cellBackColorField;
            }
            set {
                this.cellBackColorField = value;
                this.RaisePropertyChanged("CellBackColor");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string HAlignment {
            get {
                return this.hAlignmentField;
            }
            set {
                this.hAlignmentField = value;
                this.RaisePropertyChanged("HAlignment");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string VAlignment {
            get {
                return this.vAlignmentField;
            }
            set {
                this.vAlignmentField = value;
                this.RaisePropertyChanged("VAlignment");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ExtraConfiguration {
            get {
                return this.extraConfigurationField;
            }
            set {
                this.extraConfigurationField = value;
                this.RaisePropertyChanged("ExtraConfiguration");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public ConfigurationProperty[] Properties {
            get {
                return this.propertiesField;
            }
            set {
                this.propertiesField = value;
                this.RaisePropertyChanged("Properties");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Section {
            get {
                return this.sectionField;
            }
            set {
                this.sectionField = value;
                this.RaisePropertyChanged("Section");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string TextMode {
            get {
                return this.textModeField;
            }
            set {
                this.textModeField = value;
                this.RaisePropertyChanged("TextMode");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool IsEnabled {
            get {
                return this.isEnabledField;
            }
            set {
                this.isEnabledField = value;
                this.RaisePropertyChanged("IsEnabled");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool IsEnabledOnEdit {
            get {
                return this.isEnabledOnEditField;
            }
            set {
                this.isEnabledOnEditField = value;
                this.RaisePropertyChanged("IsEnabledOnEdit");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string LabelForControl {
            get {
                return this.labelForControlField;
            }
            set {
                this.labelForControlField = value;
                this.RaisePropertyChanged("LabelForControl");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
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
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool IsRequired {
            get {
                return this.isRequiredField;
            }
            set {
                this.isRequiredField = value;
                this.RaisePropertyChanged("IsRequired");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool IsHidden {
            get {
                return this.isHiddenField;
            }
            set {
                this.isHiddenField = value;
                this.RaisePropertyChanged("IsHidden");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool IsCalculated {
            get {
                return this.isCalculatedField;
            }
            set {
                this.isCalculatedField = value;
                this.RaisePropertyChanged("IsCalculated");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool CalculateForNewItemsOnly {
            get {
                return this.calculateForNewItemsOnlyField;
            }
            set {
                this.calculateForNewItemsOnlyField = value;
                this.RaisePropertyChanged("CalculateForNewItemsOnly");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string CalculationFormula {
            get {
                return this.calculationFormulaField;
            }
            set {
                this.calculationFormulaField = value;
                this.RaisePropertyChanged("CalculationFormula");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string EnabledFormula {
            get {
                return this.enabledFormulaField;
            }
            set {
                this.enabledFormulaField = value;
                this.RaisePropertyChanged("EnabledFormula");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string VisibilityFormula {
            get {
                return this.visibilityFormulaField;
            }
            set {
                this.visibilityFormulaField = value;
                this.RaisePropertyChanged("VisibilityFormula");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_Entity {
            get {
                return this.lookup_EntityField;
            }
            set {
                this.lookup_EntityField = value;
                this.RaisePropertyChanged("Lookup_Entity");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_Url {
            get {
                return this.lookup_UrlField;
            }
            set {
                this.lookup_UrlField = value;
                this.RaisePropertyChanged("Lookup_Url");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_SQLQuery {
            get {
                return this.lookup_SQLQueryField;
            }
            set {
                this.lookup_SQLQueryField = value;
                this.RaisePropertyChanged("Lookup_SQLQuery");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_WebService {
            get {
                return this.lookup_WebServiceField;
            }
            set {
                this.lookup_WebServiceField = value;
                this.RaisePropertyChanged("Lookup_WebService");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_ListQuery {
            get {
                return this.lookup_ListQueryField;
            }
            set {
                this.lookup_ListQueryField = value;
                this.RaisePropertyChanged("Lookup_ListQuery");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_ListId {
            get {
                return this.lookup_ListIdField;
            }
            set {
                this.lookup_ListIdField = value;
                this.RaisePropertyChanged("Lookup_ListId");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_ViewId {
            get {
                return this.lookup_ViewIdField;
            }
            set {
                this.lookup_ViewIdField = value;
                this.RaisePropertyChanged("Lookup_ViewId");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute()]
        public SearchSpec[] Lookup_Criteria {
            get {
                return this.lookup_CriteriaField;
            }
            set {
                this.lookup_CriteriaField = value;
                this.RaisePropertyChanged("Lookup_Criteria");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_ConstraintSourceFieldName {
            get {
                return this.lookup_ConstraintSourceFieldNameField;
            }
            set {
                this.lookup_ConstraintSourceFieldNameField = value;
                this.RaisePropertyChanged("Lookup_ConstraintSourceFieldName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_ConstraintTargetFieldName {
            get {
                return this.lookup_ConstraintTargetFieldNameField;
            }
            set {
                this.lookup_ConstraintTargetFieldNameField = value;
                this.RaisePropertyChanged("Lookup_ConstraintTargetFieldName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_ConstraintQueryType {
            get {
                return this.lookup_ConstraintQueryTypeField;
            }
            set {
                this.lookup_ConstraintQueryTypeField = value;
                this.RaisePropertyChanged("Lookup_ConstraintQueryType");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_DisplayFieldName {
            get {
                return this.lookup_DisplayFieldNameField;
            }
            set {
                this.lookup_DisplayFieldNameField = value;
                this.RaisePropertyChanged("Lookup_DisplayFieldName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_ValueFieldName {
            get {
                return this.lookup_ValueFieldNameField;
            }
            set {
                this.lookup_ValueFieldNameField = value;
                this.RaisePropertyChanged("Lookup_ValueFieldName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Lookup_StaticValuesDefinition {
            get {
                return this.lookup_StaticValuesDefinitionField;
            }
            set {
                this.lookup_StaticValuesDefinitionField = value;
                this.RaisePropertyChanged("Lookup_StaticValuesDefinition");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool Lookup_PreloadData {
            get {
                return this.lookup_PreloadDataField;
            }
            set {
                this.lookup_PreloadDataField = value;
                this.RaisePropertyChanged("Lookup_PreloadData");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool Lookup_AllowUserDefinedChoice {
            get {
                return this.lookup_AllowUserDefinedChoiceField;
            }
            set {
                this.lookup_AllowUserDefinedChoiceField = value;
                this.RaisePropertyChanged("Lookup_AllowUserDefinedChoice");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool DateTime_ShowTimePortion {
            get {
                return this.dateTime_ShowTimePortionField;
            }
            set {
                this.dateTime_ShowTimePortionField = value;
                this.RaisePropertyChanged("DateTime_ShowTimePortion");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public bool People_AllowPeopleSelectionOnly {
            get {
                return this.people_AllowPeopleSelectionOnlyField;
            }
            set {
                this.people_AllowPeopleSelectionOnlyField = value;
                this.RaisePropertyChanged("People_AllowPeopleSelectionOnly");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string People_SpecificGroupToSelectFrom {
            get {
                return this.people_SpecificGroupToSelectFromField;
            }
            set {
                this.people_SpecificGroupToSelectFromField = value;
                this.RaisePropertyChanged("People_SpecificGroupToSelectFrom");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string People_FieldToShow {
            get {
                return this.people_FieldToShowField;
            }
            set {
                this.people_FieldToShowField = value;
                this.RaisePropertyChanged("People_FieldToShow");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Detail_ListQueryName {
            get {
                return this.detail_ListQueryNameField;
            }
            set {
                this.detail_ListQueryNameField = value;
                this.RaisePropertyChanged("Detail_ListQueryName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string ValueChangeScript {
            get {
                return this.valueChangeScriptField;
            }
            set {
                this.valueChangeScriptField = value;
                this.RaisePropertyChanged("ValueChangeScript");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Value_PostUrl {
            get {
                return this.value_PostUrlField;
            }
            set {
                this.value_PostUrlField = value;
                this.RaisePropertyChanged("Value_PostUrl");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Value_WebServiceName {
            get {
                return this.value_WebServiceNameField;
            }
            set {
                this.value_WebServiceNameField = value;
                this.RaisePropertyChanged("Value_WebServiceName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Value_SQLQuery {
            get {
                return this.value_SQLQueryField;
            }
            set {
                this.value_SQLQueryField = value;
                this.RaisePropertyChanged("Value_SQLQuery");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Value_SQLQueryField {
            get {
                return this.value_SQLQueryFieldField;
            }
            set {
                this.value_SQLQueryFieldField = value;
                this.RaisePropertyChanged("Value_SQLQueryField");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Value_ListQueryField {
            get {
                return this.value_ListQueryFieldField;
            }
            set {
                this.value_ListQueryFieldField = value;
                this.RaisePropertyChanged("Value_ListQueryField");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute()]
        public string Value_WebServiceField {
            get {
                return this.value_WebServiceFieldField;
            }
            set {
                this.value_WebServiceFieldField = value;
                this.RaisePropertyChanged("Value_WebServiceField");
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        protected void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler caller = PropertyChanged;
            if (caller != null) caller(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
        }
   }
}
