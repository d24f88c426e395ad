/*
 * Defines data carriers for form layouts, field definitions and search conditions, exchanged as
 * XML in the namespace set on each type and mapped by XmlSerializer through the attributes on each
 * member. A Field holds one field's settings and can embed a BDCField. A FormTab holds arrays of
 * TabSection and FormSection, and each TabSection holds its own FormSection array, so a layout
 * nests tab, tab section and section. SearchSpec stands alone as one search condition. Every class
 * keeps each value in a private backing field and raises PropertyChanged from every setter, and no
 * class validates its values or relates one member to another.
 */
namespace BELRELIO.PowerForms.Lib.WSData {
    /// <summary>
    /// Describes one form field for XmlSerializer. Most settings are written as XML attributes of
    /// the Field element, while Description, Choices and BDCField are written as child elements.
    /// BDCField has to be an element because XmlSerializer cannot write a complex type as an
    /// attribute. Moving any member between attribute and element changes the XML shape, so data
    /// written in one shape no longer reads back into the other. DebuggerStepThrough makes the
    /// debugger step over these accessors.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class Field : object, global::System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// Null until set or read from a Description element; the getter returns it as stored.
        /// </summary>
        private string descriptionField;
        
        /// <summary>
        /// Holds the array reference exactly as assigned. Changing one element inside the array
        /// raises no PropertyChanged, because only the Choices setter raises it, so code must
        /// assign a new array for listeners to notice.
        /// </summary>
        private string[] choicesField;
        
        /// <summary>
        /// Null when no BDCField element was read and none was assigned; code that reaches into
        /// BDCField's members must allow for that.
        /// </summary>
        private BDCField bDCFieldField;
        
        private string idField;
        
        private string typeField;
        
        /// <summary>
        /// Value-type flags such as this one default to false. XmlSerializer writes a bool
        /// attribute on every output, even when false, because the class has no matching Specified
        /// member or default marker.
        /// </summary>
        private bool readOnlyField;
        
        private bool hiddenField;
        
        private string displayNameField;
        
        private string nameField;
        
        private string groupField;
        
        private string formatField;
        
        private bool percentageField;
        
        private bool requiredField;
        
        /// <summary>
        /// The lookup values below are plain strings. Setting one does not clear or check the
        /// other, so a maintainer can leave a stale pair behind.
        /// </summary>
        private string lookupListIdField;
        
        private string lookupShowFieldField;
        
        private string userSelectionModeField;
        
        private string userSelectionScopeField;
        
        private bool fillInChoicesField;
        
        private bool richTextField;
        
        private string richTextModeField;
        
        /// <summary>
        /// Stored as text whatever the field's Type is. A numeric default of five travels as the
        /// string "5" and is not parsed or checked here.
        /// </summary>
        private string defaultValueField;
        
        private bool allowMultipleField;
        
        private bool appendTextField;
        
        /// <summary>
        /// The three taxonomy strings that follow are independent values; nothing in this class
        /// keeps them consistent with IsTaxonomyKeyword or with one another.
        /// </summary>
        private string termSetIdField;
        
        private string anchorIdField;
        
        private string taxonomyHiddenFieldIdField;
        
        private bool isTaxonomyKeywordField;
        
        private bool termsForTaggingField;
        
        private bool isPathRenderedField;
        
        /// <summary>
        /// Written as a child element rather than an attribute, so the text can hold line breaks
        /// without them being normalised the way attribute values are when read back.
        /// </summary>
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
                this.RaisePropertyChanged("Description");
            }
        }
        
        /// <summary>
        /// XmlArrayAttribute writes a Choices wrapper element with one child element per string.
        /// When the wrapper is absent on input, the property keeps its prior value, which is null
        /// on a new Field.
        /// </summary>
        [global::System.Xml.Serialization.XmlArrayAttribute()]
        public string[] Choices {
            get {
                return this.choicesField;
            }
            set {
                this.choicesField = value;
                // Raised only when the whole array is replaced, not when its contents change.
                this.RaisePropertyChanged("Choices");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public BDCField BDCField {
            get {
                return this.bDCFieldField;
            }
            set {
                this.bDCFieldField = value;
                this.RaisePropertyChanged("BDCField");
            }
        }
        
        /// <summary>
        /// Any string is accepted. Nothing here enforces uniqueness across fields or a particular
        /// format.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string ID {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        /// <summary>
        /// A free string: no enumeration restricts it, and no setter checks it against the
        /// type-specific settings. For example, LookupListId can be set on a Field whose Type has
        /// no link to lookups.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string Type {
            get {
                return this.typeField;
            }
            set {
                this.typeField = value;
                this.RaisePropertyChanged("Type");
            }
        }
        
        /// <summary>
        /// An XML attribute with a bool value: XmlSerializer reads "true", "false", "1" or "0" and
        /// writes "true" or "false".
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool ReadOnly {
            get {
                return this.readOnlyField;
            }
            set {
                this.readOnlyField = value;
                this.RaisePropertyChanged("ReadOnly");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool Hidden {
            get {
                return this.hiddenField;
            }
            set {
                this.hiddenField = value;
                this.RaisePropertyChanged("Hidden");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string DisplayName {
            get {
                return this.displayNameField;
            }
            set {
                this.displayNameField = value;
                this.RaisePropertyChanged("DisplayName");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
                // The string passed to RaisePropertyChanged must match the property name exactly.
                // Listeners such as data bindings compare it, and renaming the property without
                // renaming this literal silently breaks them.
                this.RaisePropertyChanged("Name");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string Group {
            get {
                return this.groupField;
            }
            set {
                this.groupField = value;
                this.RaisePropertyChanged("Group");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string Format {
            get {
                return this.formatField;
            }
            set {
                this.formatField = value;
                this.RaisePropertyChanged("Format");
            }
        }
        
        /// <summary>
        /// Defaults to false on a new instance and when the attribute is missing from the input
        /// XML.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool Percentage {
            get {
                return this.percentageField;
            }
            set {
                this.percentageField = value;
                this.RaisePropertyChanged("Percentage");
            }
        }
        
        /// <summary>
        /// The setter only stores the flag and announces it; nothing in this class enforces it on
        /// any value.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool Required {
            get {
                return this.requiredField;
            }
            set {
                this.requiredField = value;
                this.RaisePropertyChanged("Required");
            }
        }
        
        /// <summary>
        /// Stored independently of LookupShowField; assigning one raises PropertyChanged only for
        /// that one.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string LookupListId {
            get {
                return this.lookupListIdField;
            }
            set {
                this.lookupListIdField = value;
                this.RaisePropertyChanged("LookupListId");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string LookupShowField {
            get {
                return this.lookupShowFieldField;
            }
            set {
                this.lookupShowFieldField = value;
                this.RaisePropertyChanged("LookupShowField");
            }
        }
        
        /// <summary>
        /// Free text, like UserSelectionScope below; no allowed set of values is defined here.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string UserSelectionMode {
            get {
                return this.userSelectionModeField;
            }
            set {
                this.userSelectionModeField = value;
                this.RaisePropertyChanged("UserSelectionMode");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string UserSelectionScope {
            get {
                return this.userSelectionScopeField;
            }
            set {
                this.userSelectionScopeField = value;
                this.RaisePropertyChanged("UserSelectionScope");
            }
        }
        
        /// <summary>
        /// Independent of Choices: the flag can be true with Choices null, and the setter does not
        /// look at the array.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool FillInChoices {
            get {
                return this.fillInChoicesField;
            }
            set {
                this.fillInChoicesField = value;
                this.RaisePropertyChanged("FillInChoices");
            }
        }
        
        /// <summary>
        /// RichText and RichTextMode are separate members; switching the flag off does not clear
        /// the mode string.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool RichText {
            get {
                return this.richTextField;
            }
            set {
                this.richTextField = value;
                this.RaisePropertyChanged("RichText");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string RichTextMode {
            get {
                return this.richTextModeField;
            }
            set {
                this.richTextModeField = value;
                this.RaisePropertyChanged("RichTextMode");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string DefaultValue {
            get {
                return this.defaultValueField;
            }
            set {
                this.defaultValueField = value;
                this.RaisePropertyChanged("DefaultValue");
            }
        }
        
        /// <summary>
        /// A plain bool attribute. Setting it does not reshape DefaultValue or any other member.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool AllowMultiple {
            get {
                return this.allowMultipleField;
            }
            set {
                this.allowMultipleField = value;
                this.RaisePropertyChanged("AllowMultiple");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool AppendText {
            get {
                return this.appendTextField;
            }
            set {
                this.appendTextField = value;
                this.RaisePropertyChanged("AppendText");
            }
        }
        
        /// <summary>
        /// Written as an attribute string; the class does not parse it as any identifier type.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string TermSetId {
            get {
                return this.termSetIdField;
            }
            set {
                this.termSetIdField = value;
                this.RaisePropertyChanged("TermSetId");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string AnchorId {
            get {
                return this.anchorIdField;
            }
            set {
                this.anchorIdField = value;
                this.RaisePropertyChanged("AnchorId");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string TaxonomyHiddenFieldId {
            get {
                return this.taxonomyHiddenFieldIdField;
            }
            set {
                this.taxonomyHiddenFieldIdField = value;
                this.RaisePropertyChanged("TaxonomyHiddenFieldId");
            }
        }
        
        /// <summary>
        /// Defaults to false. It is set by assignment or by reading the attribute, never derived
        /// from the taxonomy strings above.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsTaxonomyKeyword {
            get {
                return this.isTaxonomyKeywordField;
            }
            set {
                this.isTaxonomyKeywordField = value;
                this.RaisePropertyChanged("IsTaxonomyKeyword");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool TermsForTagging {
            get {
                return this.termsForTaggingField;
            }
            set {
                this.termsForTaggingField = value;
                this.RaisePropertyChanged("TermsForTagging");
            }
        }
        
        /// <summary>
        /// Defaults to false when the attribute is absent.
        /// </summary>
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsPathRendered {
            get {
                return this.isPathRenderedField;
            }
            set {
                this.isPathRenderedField = value;
                this.RaisePropertyChanged("IsPathRendered");
            }
        }
        
        /// <summary>
        /// Null while nothing is subscribed. The serializer ignores it because it is an event, not
        /// a property or field.
        /// </summary>
        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// Each setter calls this with its own property name after storing the new value. A setter
        /// that assigns the same value again still raises the event, so listeners must tolerate
        /// repeated notices. It is protected, so a derived class can announce its own properties
        /// through the same event.
        /// </summary>
        protected void RaisePropertyChanged(string propertyName) {
            // Copies the delegate to a local first. If the last handler unsubscribes on another
            // thread between the null check and the call, the local still holds the old delegate,
            // so the call cannot hit null.
            global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            // With no subscribers, the setter just stores the value and returns.
            if ((propertyChanged != null)) {
                // Handlers run synchronously on the setter's thread, one after another. Because
                // the field is already written, a handler that reads the property sees the new
                // value, and an exception from a handler propagates out of the setter after the
                // store.
                propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Holds the BDC binding settings embedded in a Field. Unlike Field, every member here is
    /// written as a child element, in declaration order, inside the BDCField element.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class BDCField : object, global::System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// These strings are null until assigned or read; nothing resolves them against a system or
        /// entity here.
        /// </summary>
        private string systemInstanceField;
        
        private string entityNameField;
        
        private string relatedFieldField;
        
        private string bDCFieldNameField;
        
        /// <summary>
        /// This array and RelatedLookupBDCFieldNames below are stored separately. Nothing in the
        /// class pairs them by index or keeps their lengths equal.
        /// </summary>
        private string[] relatedLookupSPFieldNamesField;
        
        private string[] relatedLookupBDCFieldNamesField;
        
        private string entityNamespaceField;
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string SystemInstance {
            get {
                return this.systemInstanceField;
            }
            set {
                this.systemInstanceField = value;
                this.RaisePropertyChanged("SystemInstance");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string EntityName {
            get {
                return this.entityNameField;
            }
            set {
                this.entityNameField = value;
                this.RaisePropertyChanged("EntityName");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string RelatedField {
            get {
                return this.relatedFieldField;
            }
            set {
                this.relatedFieldField = value;
                this.RaisePropertyChanged("RelatedField");
            }
        }
        
        /// <summary>
        /// The property BDCFieldName sits inside a type also named BDCField, and Field has a
        /// property BDCField. The names do not clash because one is a type and the other a member
        /// of Field.
        /// </summary>
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string BDCFieldName {
            get {
                return this.bDCFieldNameField;
            }
            set {
                this.bDCFieldNameField = value;
                this.RaisePropertyChanged("BDCFieldName");
            }
        }
        
        /// <summary>
        /// Each array is written as a wrapper element with one child per string. As with
        /// Field.Choices, changing an element in place raises no notification.
        /// </summary>
        [global::System.Xml.Serialization.XmlArrayAttribute()]
        public string[] RelatedLookupSPFieldNames {
            get {
                return this.relatedLookupSPFieldNamesField;
            }
            set {
                this.relatedLookupSPFieldNamesField = value;
                this.RaisePropertyChanged("RelatedLookupSPFieldNames");
            }
        }
        
        [global::System.Xml.Serialization.XmlArrayAttribute()]
        public string[] RelatedLookupBDCFieldNames {
            get {
                return this.relatedLookupBDCFieldNamesField;
            }
            set {
                this.relatedLookupBDCFieldNamesField = value;
                this.RaisePropertyChanged("RelatedLookupBDCFieldNames");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string EntityNamespace {
            get {
                return this.entityNamespaceField;
            }
            set {
                this.entityNamespaceField = value;
                this.RaisePropertyChanged("EntityNamespace");
            }
        }
        
        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            // Local copy of the handler, taken for the same thread-race reason as in Field.
            global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Describes one search condition as XML child elements. Its strings are not parsed or checked,
    /// and the class does not relate one SearchSpec to another.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class SearchSpec : object, global::System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// The two parenthesis flags are separate bools defaulting to false. A single spec can have
        /// both, either or neither set, and this class accepts all four combinations.
        /// </summary>
        private bool leftParenthesisField;
        
        private bool rightParenthesisField;
        
        private string fieldNameField;
        
        /// <summary>
        /// Held as text whatever the compared type is; a date or number arrives as its string form.
        /// </summary>
        private string fieldValueField;
        
        /// <summary>
        /// Free string; no list of valid operators is defined or checked here.
        /// </summary>
        private string operatorField;
        
        /// <summary>
        /// Written as an element here, whereas Field.Type is written as an attribute. The two
        /// properties share a name but not an XML shape.
        /// </summary>
        private string typeField;
        
        private string clauseField;
        
        /// <summary>
        /// Defaults to false on a new instance and when the element is missing from the input.
        /// </summary>
        private bool ignoreBlankField;
        
        /// <summary>
        /// Any int is stored, including zero and negatives; a new instance holds 0. No limit is
        /// applied by this class.
        /// </summary>
        private int maxCountForInOperatorField;
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public bool LeftParenthesis {
            get {
                return this.leftParenthesisField;
            }
            set {
                this.leftParenthesisField = value;
                this.RaisePropertyChanged("LeftParenthesis");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public bool RightParenthesis {
            get {
                return this.rightParenthesisField;
            }
            set {
                this.rightParenthesisField = value;
                this.RaisePropertyChanged("RightParenthesis");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string FieldName {
            get {
                return this.fieldNameField;
            }
            set {
                this.fieldNameField = value;
                this.RaisePropertyChanged("FieldName");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string FieldValue {
            get {
                return this.fieldValueField;
            }
            set {
                this.fieldValueField = value;
                this.RaisePropertyChanged("FieldValue");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Operator {
            get {
                return this.operatorField;
            }
            set {
                this.operatorField = value;
                this.RaisePropertyChanged("Operator");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Type {
            get {
                return this.typeField;
            }
            set {
                this.typeField = value;
                this.RaisePropertyChanged("Type");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Clause {
            get {
                return this.clauseField;
            }
            set {
                this.clauseField = value;
                this.RaisePropertyChanged("Clause");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public bool IgnoreBlank {
            get {
                return this.ignoreBlankField;
            }
            set {
                this.ignoreBlankField = value;
                this.RaisePropertyChanged("IgnoreBlank");
            }
        }
        
        /// <summary>
        /// An int element: on input, text that does not parse as an int makes XmlSerializer fail
        /// rather than fall back to 0.
        /// </summary>
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public int MaxCountForInOperator {
            get {
                return this.maxCountForInOperatorField;
            }
            set {
                this.maxCountForInOperatorField = value;
                this.RaisePropertyChanged("MaxCountForInOperator");
            }
        }
        
        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            // Same local-copy step as the other classes, so unsubscribing on another thread cannot
            // leave a null delegate to call.
            global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Describes one section of a form layout, written entirely as child elements. It is the leaf
    /// of the tab layout: FormTab and TabSection both hold FormSection arrays, but a FormSection
    /// holds no nested sections.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class FormSection : object, global::System.ComponentModel.INotifyPropertyChanged {
        
        private string headerField;
        
        private string idField;
        
        private string placeholderField;
        
        private string keyField;
        
        /// <summary>
        /// A reference held as text only. Nothing here looks up a TabSection by this value or
        /// checks that one exists.
        /// </summary>
        private string parentTabSectionField;
        
        /// <summary>
        /// The three int settings that follow default to 0 and accept any value, negatives
        /// included; no setter clamps them.
        /// </summary>
        private int columnsField;
        
        private int cornerRadiusField;
        
        private int borderWidthField;
        
        /// <summary>
        /// One string, not split or parsed here. Nothing ties how many widths it lists to the
        /// Columns count.
        /// </summary>
        private string columnWidthsField;
        
        /// <summary>
        /// ShowBorder, BorderWidth and BorderColor are stored independently; turning ShowBorder off
        /// leaves the width and colour as they were.
        /// </summary>
        private bool showBorderField;
        
        private string innerTabField;
        
        private bool createTabField;
        
        /// <summary>
        /// Collapsing and IsCollapsed are separate flags; IsCollapsed can be true while Collapsing
        /// is false, and no setter prevents it.
        /// </summary>
        private bool collapsingField;
        
        private bool isCollapsedField;
        
        /// <summary>
        /// The colour strings are kept as given, with no parsing or format check.
        /// </summary>
        private string borderColorField;
        
        private string backColorField;
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Header {
            get {
                return this.headerField;
            }
            set {
                this.headerField = value;
                this.RaisePropertyChanged("Header");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string ID {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Placeholder {
            get {
                return this.placeholderField;
            }
            set {
                this.placeholderField = value;
                this.RaisePropertyChanged("Placeholder");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Key {
            get {
                return this.keyField;
            }
            set {
                this.keyField = value;
                this.RaisePropertyChanged("Key");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string ParentTabSection {
            get {
                return this.parentTabSectionField;
            }
            set {
                this.parentTabSectionField = value;
                this.RaisePropertyChanged("ParentTabSection");
            }
        }
        
        /// <summary>
        /// An int element: a missing element leaves 0, while element text that is not a valid int
        /// makes deserialization fail.
        /// </summary>
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public int Columns {
            get {
                return this.columnsField;
            }
            set {
                this.columnsField = value;
                this.RaisePropertyChanged("Columns");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public int CornerRadius {
            get {
                return this.cornerRadiusField;
            }
            set {
                this.cornerRadiusField = value;
                this.RaisePropertyChanged("CornerRadius");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public int BorderWidth {
            get {
                return this.borderWidthField;
            }
            set {
                this.borderWidthField = value;
                this.RaisePropertyChanged("BorderWidth");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string ColumnWidths {
            get {
                return this.columnWidthsField;
            }
            set {
                this.columnWidthsField = value;
                this.RaisePropertyChanged("ColumnWidths");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public bool ShowBorder {
            get {
                return this.showBorderField;
            }
            set {
                this.showBorderField = value;
                this.RaisePropertyChanged("ShowBorder");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string InnerTab {
            get {
                return this.innerTabField;
            }
            set {
                this.innerTabField = value;
                this.RaisePropertyChanged("InnerTab");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public bool CreateTab {
            get {
                return this.createTabField;
            }
            set {
                this.createTabField = value;
                this.RaisePropertyChanged("CreateTab");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public bool Collapsing {
            get {
                return this.collapsingField;
            }
            set {
                this.collapsingField = value;
                this.RaisePropertyChanged("Collapsing");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public bool IsCollapsed {
            get {
                return this.isCollapsedField;
            }
            set {
                this.isCollapsedField = value;
                this.RaisePropertyChanged("IsCollapsed");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string BorderColor {
            get {
                return this.borderColorField;
            }
            set {
                this.borderColorField = value;
                this.RaisePropertyChanged("BorderColor");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string BackColor {
            get {
                return this.backColorField;
            }
            set {
                this.backColorField = value;
                this.RaisePropertyChanged("BackColor");
            }
        }
        
        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                // Raised after the store, so a handler reading any property sees the new value.
                propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Places a group of sections inside a FormTab. GridRow, GridRowSpan, GridColumn and
    /// GridColumnSpan are plain ints, while Width is a string.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class TabSection : object, global::System.ComponentModel.INotifyPropertyChanged {
        
        private string headerField;
        
        private string idField;
        
        /// <summary>
        /// Text rather than a number, so it is not checked or converted here.
        /// </summary>
        private string widthField;
        
        /// <summary>
        /// The grid ints below default to 0 and accept any value, including zero spans and
        /// negatives. Nothing here checks positions for overlap.
        /// </summary>
        private int gridRowField;
        
        private int gridRowSpanField;
        
        private int gridColumnField;
        
        private int gridColumnSpanField;
        
        /// <summary>
        /// This tab section's own array. An object placed here and also in another array is the
        /// same reference in both, since the setters store references without copying.
        /// </summary>
        private FormSection[] sectionsField;
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Header {
            get {
                return this.headerField;
            }
            set {
                this.headerField = value;
                this.RaisePropertyChanged("Header");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string ID {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Width {
            get {
                return this.widthField;
            }
            set {
                this.widthField = value;
                this.RaisePropertyChanged("Width");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public int GridRow {
            get {
                return this.gridRowField;
            }
            set {
                this.gridRowField = value;
                this.RaisePropertyChanged("GridRow");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public int GridRowSpan {
            get {
                return this.gridRowSpanField;
            }
            set {
                this.gridRowSpanField = value;
                this.RaisePropertyChanged("GridRowSpan");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public int GridColumn {
            get {
                return this.gridColumnField;
            }
            set {
                this.gridColumnField = value;
                this.RaisePropertyChanged("GridColumn");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public int GridColumnSpan {
            get {
                return this.gridColumnSpanField;
            }
            set {
                this.gridColumnSpanField = value;
                this.RaisePropertyChanged("GridColumnSpan");
            }
        }
        
        /// <summary>
        /// A wrapper element with one FormSection child per item. A missing wrapper leaves null on
        /// a new instance, so loops over Sections must check for null.
        /// </summary>
        [global::System.Xml.Serialization.XmlArrayAttribute()]
        public FormSection[] Sections {
            get {
                return this.sectionsField;
            }
            set {
                this.sectionsField = value;
                this.RaisePropertyChanged("Sections");
            }
        }
        
        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Top of the layout graph: one tab holding TabSections, which hold their own FormSections,
    /// plus FormSections directly under the tab. The two arrays are independent, and either, both
    /// or neither may be set.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://forms-services.example/")]
    public class FormTab : object, global::System.ComponentModel.INotifyPropertyChanged {
        
        private string headerField;
        
        private string idField;
        
        /// <summary>
        /// Defaults to false; the class only stores it and does not load anything.
        /// </summary>
        private bool lazyLoadingField;
        
        /// <summary>
        /// Replacing this array raises "TabSections". Edits inside it, or inside a nested
        /// TabSection's Sections, raise nothing on the FormTab; those nested setters raise only on
        /// their own objects.
        /// </summary>
        private TabSection[] tabSectionsField;
        
        /// <summary>
        /// Separate from the sections held inside TabSections. Nothing here merges the two lists or
        /// checks for the same FormSection appearing in both.
        /// </summary>
        private FormSection[] sectionsField;
        
        private string hTMLTemplateField;
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string Header {
            get {
                return this.headerField;
            }
            set {
                this.headerField = value;
                this.RaisePropertyChanged("Header");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string ID {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public bool LazyLoading {
            get {
                return this.lazyLoadingField;
            }
            set {
                this.lazyLoadingField = value;
                this.RaisePropertyChanged("LazyLoading");
            }
        }
        
        [global::System.Xml.Serialization.XmlArrayAttribute()]
        public TabSection[] TabSections {
            get {
                return this.tabSectionsField;
            }
            set {
                this.tabSectionsField = value;
                this.RaisePropertyChanged("TabSections");
            }
        }
        
        [global::System.Xml.Serialization.XmlArrayAttribute()]
        public FormSection[] Sections {
            get {
                return this.sectionsField;
            }
            set {
                this.sectionsField = value;
                this.RaisePropertyChanged("Sections");
            }
        }
        
        /// <summary>
        /// An element holding markup as text. XmlSerializer escapes characters such as &lt; and
        /// &amp; on output and restores them on input, so the string reads back unchanged.
        /// </summary>
        [global::System.Xml.Serialization.XmlElementAttribute()]
        public string HTMLTemplate {
            get {
                return this.hTMLTemplateField;
            }
            set {
                this.hTMLTemplateField = value;
                this.RaisePropertyChanged("HTMLTemplate");
            }
        }
        
        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// Same notification helper as the other classes; listeners on a FormTab receive only names
        /// of FormTab's own properties.
        /// </summary>
        protected void RaisePropertyChanged(string propertyName) {
            global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            // Skips the call when nothing is subscribed.
            if ((propertyChanged != null)) {
                propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
