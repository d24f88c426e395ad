using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml.Serialization;
using System;
using System.Xml.Linq;
using System.Web.Script.Serialization;


namespace BELRELIO.PowerWebForms
{
    public class FormControl
 {
  #region AJAX
  // These methods and properties are required for the AJAX approach
  // The Isdirty is not working very well.
  // Only the controls included in the Page are compared
  // So, the Isdirty changes when a new control was added. You need to refresh.
  private bool _IsDirty = true;
  private bool _IsDatasourceDirty = true; //When a lookup related column changes

  [ScriptIgnore]
  [XmlIgnore]
  public bool IsDirty
  {
    get { return _IsDirty; }
    set { _IsDirty = value; }
  }


  [ScriptIgnore]
  [XmlIgnore]
  public bool IsDatasourceDirty
  {
    get { return _IsDatasourceDirty; }
    set { _IsDatasourceDirty = value; }
  }

 


  public event EventHandler BusyChanged;
  private bool _IsBusy;

  [XmlIgnore]
  public bool IsBusy
  {
    get { return _IsBusy; }
    set
    {
      // The event fires only on an actual change, so setting the same value twice raises it once.
      if (_IsBusy != value)
      {
        _IsBusy = value;
        if (this.BusyChanged != null)
          this.BusyChanged(this, null);
      }
    }
  }

  // This variable indicates that the control is within a phase when it should reset the values
  private bool _DuringInit = false;


  [ScriptIgnore]
  [XmlIgnore]
  public bool DuringInit
  {
    get { return _DuringInit; }
    set { _DuringInit = value; }
  }


  // Used by the control and to save additional information, specially in AJAX mode
  public object Tag { get; set; }

  [ScriptIgnore]
  [XmlIgnore]
  public bool ManualEnabledState { get; set; }

  [ScriptIgnore]
  [XmlIgnore]
  public bool ManualVisibleState { get; set; }
  internal bool ShouldSetValueAfterLookupLoaded { get; set; }
  internal string ValueToSetAfterLookupLoaded { get; set; }

  void ControlLookupLoaded(object sender, EventArgs e)
  {
    this.OnLookupLoaded();
  }

  void ControlValueChanged(object sender, EventArgs e)
  {
    // Forwards the change with this control as the sender, so listeners see the form control
    // rather than the inner control.
    if (this.ValueChanged != null)
      this.ValueChanged(this, null);

  }

  public void OnLookupLoaded()
  {
    if (this.LookupLoaded != null)
      this.LookupLoaded(this, null);
  }
  public event EventHandler LookupLoaded;
  public event EventHandler ValueChanged;


  #endregion



  /// <summary>
  /// Reference to the actual entity containing the information on how each field is supposed to work
  /// </summary>
  public Field ListProperty { get; set; }

  /// <summary>
  /// Used to identify each control within the form
  /// </summary>
  public string Name
  {
    get { return _Name; }
    set { _Name = value; }
  }
  private string _Name = "";

  /// <summary>
  /// This is a reference to the parent FormSection where the controls are contained.
  /// </summary>
  [ScriptIgnore] //No JSON Serialization
  [XmlIgnore] //No XML Serialization
  public FormSection ParentSection { get; set; }

  /// <summary>
  /// This is a reference to the parent Tab where the controls are contained.
  /// </summary>
  [ScriptIgnore] //No JSON Serialization
  [XmlIgnore] //No XML Serialization
  public FormTab ParentTab { get; set; }

  /// <summary>
  /// This is a reference to the parent FormTemplate where this Control is contain.
  /// </summary>
  [ScriptIgnore] //No JSON Serialization
  [XmlIgnore] //No XML Serialization
  public FormTemplate ParentTemplate { get; set; }


  /// <summary>
  /// This is a reference to the parent Dashboard where this Control is contain.
  /// </summary>
  [ScriptIgnore] //No JSON Serialization
  [XmlIgnore] //No XML Serialization
  public Dashboard ParentDashboard { get; set; }


  /// <summary>
  /// Default value or Value loaded. The new control are created empty, so the Value will be also <empty> for new ones.
  /// </summary>
  public string Value
  {
    get { return _Value; }
    set { _Value = value; }
  }
  private string _Value;

  /// <summary>
  /// Let's the user to change the behavior the control based on the ControlType.
  /// </summary>
  public string ControlType
  {
    get { return _ControlType; }
    set { _ControlType = value; }
  }
  private string _ControlType = "TextBox";


  // Special control properties (not supported by ControlType property)
  //-------------------------------------------------
  /// <summary>
  /// Indicates if the control should save its value back to the database
  /// </summary>
  public bool NotSaved { get; set; }

  /// <summary>
  /// Indicates if the control load value from the database
  /// </summary>
  public string TargetFieldName
  {
    get { return _TargetFieldName; }
    set { _TargetFieldName = value; }
  }
  private string _TargetFieldName;

  // BDC Helpers
  public string BDCInstance { get; set; }
  public string BDCEntityName { get; set; }
  public string BDCRelatedField { get; set; }
  public string BDCFieldName { get; set; }
  public string BDCEntityNamespace { get; set; }

  // Taxonomy Helpers
  public string TermSetId
  {
    get { return _TermSetId; }
    set { _TermSetId = value; }
  }
  private string _TermSetId;

  public string AnchorId
  {
    get { return _AnchorId; }
    set { _AnchorId = value; }
  }
  private string _AnchorId;

  public bool IsPathRendered
  {
    get { return _IsPathRendered; }
    set { _IsPathRendered = value; }
  }
  private bool _IsPathRendered;

  /// <summary>
  /// The field type is compared without regard to case. Only the two taxonomy types route the
  /// control to the taxonomy tab. An unbound control is never a taxonomy control.
  /// </summary>
  public bool IsTaxonomyControl
  {
    get
    {
      if (ListProperty == null)
      {
        return false;
      }
      string ft = ListProperty.Type.ToLower(Utils.CI_US);
      if (ft == "taxonomyfieldtype" || ft == "taxonomyfieldtypemulti")
      {
        // The control should go to the taxonomy tab
        return true;
      }
      else
      {
        // Go back to the regular tabs
        return false;
      }
    }
  }

  public string TaxonomyHiddenFieldId
  {
    get { return _TaxonomyHiddenFieldId; }
    set { _TaxonomyHiddenFieldId = value; }
  }
  private string _TaxonomyHiddenFieldId;

  // Determined by code
  public string TaxonomyHiddenFieldName { get; set; }
  public bool IsTaxonomyKeyword
  {
    get { return _IsTaxonomyKeyword; }
    set { _IsTaxonomyKeyword = value; }
  }
  private bool _IsTaxonomyKeyword;




  public bool TermsForTagging
  {
    get { return _TermsForTagging; }
    set { _TermsForTagging = value; }
  }
  private bool _TermsForTagging;




  /// <summary>
  /// If the value is html (HyperLink), which is the format to use
  /// </summary>
  public string HyperlinkFormat
  {
    get { return _HyperlinkFormat; }
    set { _HyperlinkFormat = value; }
  }
  private string _HyperlinkFormat;

  public int GridRow
  {
    get { return _GridRow; }
    set { _GridRow = value; }
  }
  private int _GridRow;

  public int GridColumn
  {
    get { return _GridColumn; }
    set { _GridColumn = value; }
  }
  private int _GridColumn;

  /// <summary>
  /// Number of rows to merge starting with current row
  /// </summary>
  public int GridRowSpan
  {
    get { return _GridRowSpan; }
    set { _GridRowSpan = value; }
  }
  private int _GridRowSpan = 1;

  /// <summary>
  /// Number of columns to merge within the current grid
  /// </summary>
  public int GridColumnSpan
  {
    get { return _GridColumnSpan; }
    set { _GridColumnSpan = value; }
  }
  private int _GridColumnSpan = 1;


  public int Margin
  {
    get { return _Margin; }
    set { _Margin = value; }
  }
  private int _Margin;
  public int Width
  {
    get { return _Width; }
    set { _Width = value; }
  }
  private int _Width;

  public int Height
  {
    get { return _Height; }
    set { _Height = value; }
  }
  private int _Height;

  public bool FontBold
  {
    get { return _FontBold; }
    set { _FontBold = value; }
  }
  private bool _FontBold;

  public bool FontItalics
  {
    get { return _FontItalics; }
    set { _FontItalics = value; }
  }
  private bool _FontItalics;



  /// <summary>
  /// Used to check on TextBox (ControlType) if Text should be multiline (TextArea). Default=false
  /// </summary>
  public bool TextMultiLine
  {
    get { return _TextMultiLine; }
    set { _TextMultiLine = value; }
  }
  private bool _TextMultiLine;



  public double? FontSize
  {
    get { return _FontSize; }
    set { _FontSize = value; }
  }
  private double? _FontSize;

  public string ForeColor
  {
    get { return _ForeColor; }
    set { _ForeColor = value; }
  }
  private string _ForeColor = "Black";

  public string BackColor
  {
    get { return _BackColor; }
    set { _BackColor = value; }
  }
  private string _BackColor = "";

  public string CellBackColor
  {
    get { return _CellBackColor; }
    set { _CellBackColor = value; }
  }
  private string _CellBackColor = "";

  public string HAlignment
  {
    get { return _HAlignment; }
    set { _HAlignment = value; }
  }
  private string _HAlignment = "stretch"; //“left”, “center”, “right” or “stretch"; //Default

  public string VAlignment
  {
    get { return _VAlignment; }
    set { _VAlignment = value; }
  }
  private string _VAlignment = "center"; // “top”, “center” or “bottom”; //Default

  /// <summary>
  /// Used for special configuration
  /// </summary>
  public string ExtraConfiguration
  {
    get { return _ExtraConfiguration; }
    set { _ExtraConfiguration = value; }
  }
  private string _ExtraConfiguration;

  public ConfigurationBag Properties { get; set; }

  /// <summary>
  /// Used in conjunction with Dashboard is the Tab where this control should belong to.
  /// </summary>
  public string Section { get; set; }


  /// <summary>
  /// Indicates what is going to be the new value saved
  /// </summary>
  public string TextMode
  {
    // Once the control is bound to a list field, the mode comes only from that field and the
    // setter is ignored. For example, rich text with mode "FullHtml" gives "FullHtml", and rich
    // text with no mode gives "Plain".
    get
    {
      if (ListProperty == null)
      {
        return _TextMode;
      }
      else
      {
        if (!ListProperty.RichText)
        {
          return "Plain";
        }
        else if (ListProperty.RichText && ListProperty.RichTextMode != null && ListProperty.RichTextMode.ToLower(Utils.CI_US) == "compatible")
        {
          return "RichText";
        }
        else if (ListProperty.RichText && ListProperty.RichTextMode != null && ListProperty.RichTextMode.ToLower(Utils.CI_US) == "fullhtml")
        {
          return "FullHtml";
        }
        else
        {
          return "Plain";
        }
      }
    }
    set
    {
      // Values set while bound are dropped, not kept for later.
      if (ListProperty == null)
      {
        _TextMode = value;
      }

    }
  }
  private string _TextMode = "Undefined";

  public bool AppendText
  {
    get
    {
      if (ListProperty == null)
      {
        return false;
      }
      else
      {
        return ListProperty.AppendText;
      }
    }
  }

  public bool IsPercentage
  {
    get
    {
      if (ListProperty == null)
      {
        return false;
      }
      else
      {
        return ListProperty.Percentage;
      }
    }
  }

  /// <summary>
  /// Returns true when another control in the same template takes its related field from this
  /// control's TargetFieldName. The control itself is skipped.
  /// </summary>
  public bool IsRelatedControl()
  {
    //Determine if this control is supporting another control based on the TargetFieldName.
    //This can happen when the another control uses the Lookup
    //In that case, only the main one should be saved. No the support one.

    if (this.ParentTemplate == null)
    {
      return false;
    }

    foreach (var fc in this.ParentTemplate.Controls)
    {
      if (fc == this)
      {
        continue;
      }

      if (fc.BDCRelatedField == this.TargetFieldName)
      {
        return true; //If there is control configured to get its values from this    
      }

    }

    return false;

  }

  /// <summary>
  /// Returns true when another control names this control's target field as its taxonomy hidden
  /// field.
  /// </summary>
  public bool IsHiddenTaxonomyField()
  {
    //Determine if this control is the hidden field of a taxonomy control based on the TargetFieldName.

    if (this.ParentTemplate == null)
    {
      return false;
    }

    foreach (var fc in this.ParentTemplate.Controls)
    {
      if (fc == this)
      {
        continue;
      }

      if (fc.TaxonomyHiddenFieldName == this.TargetFieldName)
      {
        return true;
      }

    }

    return false;

  }



  public bool IsEnabled
  {
    get { return _IsEnabled; }
    set { _IsEnabled = value; }
  }
  private bool _IsEnabled = true;

  public bool IsEnabledOnEdit
  {
    get { return _IsEnabledOnEdit; }
    set { _IsEnabledOnEdit = value; }
  }
  private bool _IsEnabledOnEdit = true;

  /// <summary>
  /// This value will travel to the control so that if the control uses the label, 
  /// it is going to be used. An example, on a Checkbox, the checkbox may not show the label.\
  /// Also used for the button
  /// </summary>
  public string LabelForControl
  {
    get { return _LabelForControl; }
    set { _LabelForControl = value; }
  }
  private string _LabelForControl = "";

  /// <summary>
  /// The default value to show when the form is new
  /// </summary>
  public string DefaultValue
  {
    get { return _DefaultValue; }
    set { _DefaultValue = value; }
  }
  private string _DefaultValue = "";



  /// <summary>
  /// Indicates if the value of the control should be required
  /// </summary>
  public bool IsRequired
  {
    get { return _IsRequired; }
    set { _IsRequired = value; }
  }
  private bool _IsRequired;

  /// <summary>
  /// The control is visible on the Form
  /// </summary>
  public bool IsHidden
  {
    get { return _IsHidden; }
    set { _IsHidden = value; }
  }
  private bool _IsHidden;

  /// <summary>
  /// True if the value of the control should be calculated. Than the Formula should contain a valid formula
  /// </summary>
  public bool IsCalculated
  {
    get { return _IsCalculated; }
    set { _IsCalculated = value; }
  }
  private bool _IsCalculated;

  /// <summary>
  /// used only when IsCalculated is set
  /// </summary>
  public bool CalculateForNewItemsOnly
  {
    get { return _CalculateForNewItemsOnly; }
    set { _CalculateForNewItemsOnly = value; }
  }
  private bool _CalculateForNewItemsOnly;

  /// <summary>
  /// Calculated using fields from the template separated using "|". Formula will be executed for each IsCalculate empty field at the end and for each ValueChange
  /// </summary>
  public string CalculationFormula
  {
    get { return _CalculationFormula; }
    set { _CalculationFormula = value; }
  }
  private string _CalculationFormula;

  /// <summary>
  /// Determines the enabled state of the control using formulas and literal checks
  /// </summary>
  public string EnabledFormula
  {
    get { return _EnabledFormula; }
    set { _EnabledFormula = value; }
  }
  private string _EnabledFormula;
  /// <summary>
  /// Determines the visibility of the control using formulas and literal checks
  /// </summary>
  public string VisibilityFormula
  {
    get { return _VisibilityFormula; }
    set { _VisibilityFormula = value; }
  }
  private string _VisibilityFormula;

  /// <summary>
  /// Used for the lookup entity, in case of a Business Entity reference
  /// </summary>
  public string Lookup_Entity
  {
    get { return _Lookup_Entity; }
    set { _Lookup_Entity = value; }
  }
  private string _Lookup_Entity;

  /// <summary>
  /// Used by the lookup, in case of Business Entity Or Static URL reference
  /// </summary>
  public string Lookup_Url
  {
    get { return _Lookup_Url; }
    set { _Lookup_Url = value; }
  }
  private string _Lookup_Url;

  /// <summary>
  /// Used by the lookup when reading data from a SQL Link
  /// </summary>
  public string Lookup_SQLQuery
  {
    get { return _Lookup_SQLQuery; }
    set { _Lookup_SQLQuery = value; }
  }
  private string _Lookup_SQLQuery;

  public string Lookup_WebService
  {
    get { return _Lookup_WebService; }
    set { _Lookup_WebService = value; }
  }
  private string _Lookup_WebService;

  /// <summary>
  /// The name is matched without regard to case, and the first query with that name wins. No
  /// template or no name gives null.
  /// </summary>
  public SQLQuery GetLookupSQLQuery()
  {
    if (this.ParentTemplate == null || string.IsNullOrEmpty(this.Lookup_SQLQuery))
    {
      return null;
    }

    foreach (var q in this.ParentTemplate.SQLQueries)
    {
      if (q.Name.ToLower(Utils.CI_US) == this.Lookup_SQLQuery.ToLower(Utils.CI_US))
      {
        return q;
      }
    }

    return null;
  }

  /// <summary>
  /// Same lookup rule as GetLookupSQLQuery, applied to the template's web service calls.
  /// </summary>
  public WebServiceCall GetLookupWebService()
  {
    if (this.ParentTemplate == null || string.IsNullOrEmpty(this.Lookup_WebService))
    {
      return null;
    }

    foreach (var q in this.ParentTemplate.WebServiceCalls)
    {
      if (q.Name.ToLower(Utils.CI_US) == this.Lookup_WebService.ToLower(Utils.CI_US))
      {
        return q;
      }
    }

    return null;
  }



  /// <summary>
  /// Used by the lookup when reading data from a SharePoint List
  /// </summary>
  public string Lookup_ListQuery
  {
    get { return _Lookup_ListQuery; }
    set { _Lookup_ListQuery = value; }
  }
  private string _Lookup_ListQuery;

  /// <summary>
  /// Same case-insensitive, first-match rule, applied to the template's list queries.
  /// </summary>
  public ListQuery GetLookupListQuery()
  {
    if (this.ParentTemplate == null || string.IsNullOrEmpty(this.Lookup_ListQuery))
    {
      return null;
    }

    foreach (var q in this.ParentTemplate.ListQueries)
    {
      if (q.Name.ToLower(Utils.CI_US) == this.Lookup_ListQuery.ToLower(Utils.CI_US))
      {
        return q;
      }
    }

    return null;
  }

  /// <summary>
  /// Used by the lookup, in case of SharePoint List
  /// </summary>
  public string Lookup_ListId                                       // format: [Web URL] + "|" + ListId
  {
    get
    {
      return _Lookup_ListId;
    }
    set
    {
      _Lookup_ListId = value;
      // Stored in upper case, so ids compare the same whatever case they were entered in.
      // Serialize writes the upper-case form.
      if (!string.IsNullOrEmpty(_Lookup_ListId))
      {
        _Lookup_ListId = _Lookup_ListId.ToUpper(Utils.CI_US);
      }
    }
  }
  private string _Lookup_ListId;

  /// <summary>
  /// Used by the Listquery
  /// </summary>
  public string Lookup_ViewId
  {
    get
    {
      return _Lookup_ViewId;
    }
    set
    {
      _Lookup_ViewId = value;
      // Upper-cased for the same reason as Lookup_ListId.
      if (!string.IsNullOrEmpty(_Lookup_ViewId))
      {
        _Lookup_ViewId = _Lookup_ViewId.ToUpper(Utils.CI_US);
      }
    }
  }
  private string _Lookup_ViewId;

  public SearchSpec[] Lookup_Criteria { get { return _Lookup_Criteria; } set { _Lookup_Criteria = value; } }
  private SearchSpec[] _Lookup_Criteria;

  /// <summary>
  /// Each criterion becomes eight ";"-separated parts and criteria are joined with "|". For
  /// example: "Title;abc;Equals;Text;AND;No;(;" and the next criterion follow after a "|". Values
  /// that contain ";" or "|" will not split back the same way in SetLookupCriteriaFromString. A
  /// null array gives "".
  /// </summary>
  public string LookupCriteriaAsString()
  {
    if (this.Lookup_Criteria == null)
    {
      return "";
    }

    StringBuilder sb = new StringBuilder();
    for (int i = 0; i < this.Lookup_Criteria.Length; i++)
    {
      if (i > 0)
      {
        sb.Append("|");
      }

      sb.Append(string.Format("{0};{1};{2};{3};{4};{5};{6};{7}", this.Lookup_Criteria[i].FieldName, this.Lookup_Criteria[i].FieldValue,
        this.Lookup_Criteria[i].Operator, this.Lookup_Criteria[i].Type, this.Lookup_Criteria[i].Clause.ToString(),
        ((this.Lookup_Criteria[i].IgnoreBlank) ? "Yes" : "No"), (this.Lookup_Criteria[i].LeftParenthesis ? "(" : ""), (this.Lookup_Criteria[i].RightParenthesis ? ")" : "")));
    }

    return sb.ToString();
  }

  /// <summary>
  /// Parses the format produced by LookupCriteriaAsString and always replaces the whole array. Null
  /// or empty input gives an empty array, not null. Entries with fewer than four parts are dropped.
  /// Missing trailing parts default to AND, no ignore-on-blank and no parentheses.
  /// </summary>
  public void SetLookupCriteriaFromString(string criteria)
  {
    List<SearchSpec> items = new List<SearchSpec>();
    if (!string.IsNullOrEmpty(criteria))
    {
      string[] sCriteria = criteria.Split("|".ToCharArray());
      foreach (var c in sCriteria)
      {
        if (c.Trim() != "")
        {

          string[] oc = c.Split(";".ToCharArray());
          if (oc.Length >= 4)
          {
            string fieldName = oc[0].Trim();
            string sVal = oc[1].Trim();
            string sOp = oc[2].Trim();
            string sType = oc[3].Trim();
            string sAnd = "AND";
            // Only "or", in any case, gives OR. Anything else, including a missing part, means
            // AND.
            if (oc.Length > 4 && oc[4].ToLower(Utils.CI_US) == "or")
            {
              sAnd = "OR";
            }

            bool ignoreOnBlank = false;
            if (oc.Length > 5)
            {
              ignoreOnBlank = oc[5].ToLower(Utils.CI_US) == "yes";
            }

            // "Equals" is passed as the fallback operator for text that is not recognised.
            string so = Utils.ParseSearchOperator(sOp, "Equals");
            bool LeftParenthesis = false;
            if (oc.Length > 6)
            {
              // Parentheses must match exactly; any other text in these positions counts as none.
              LeftParenthesis = oc[6] == "(";
            }

            bool RightParenthesis = false;
            if (oc.Length > 7)
            {
              RightParenthesis = oc[7] == ")";
            }

            items.Add(new SearchSpec() { FieldName = fieldName, FieldValue = sVal, Operator = so, Type = sType, Clause = sAnd, IgnoreBlank = ignoreOnBlank, LeftParenthesis = LeftParenthesis, RightParenthesis = RightParenthesis });


          }
        }
      }
    }

    this.Lookup_Criteria = items.ToArray();

  }

  public string Lookup_ConstraintSourceFieldName
  {
    get { return _Lookup_ConstraintSourceFieldName; }
    set { _Lookup_ConstraintSourceFieldName = value; }
  }
  private string _Lookup_ConstraintSourceFieldName;

  public string Lookup_ConstraintTargetFieldName
  {
    get { return _Lookup_ConstraintTargetFieldName; }
    set { _Lookup_ConstraintTargetFieldName = value; }
  }
  private string _Lookup_ConstraintTargetFieldName;

  public string Lookup_ConstraintQueryType
  {
    get { return _Lookup_ConstraintQueryType; }
    set { _Lookup_ConstraintQueryType = value; }
  }
  private string _Lookup_ConstraintQueryType;




  /// <summary>
  /// Used by the lookup, value that is going to be display on the screen
  /// </summary>
  public string Lookup_DisplayFieldName
  {
    get { return _Lookup_DisplayFieldName; }
    set
    {
      _Lookup_DisplayFieldName = value;
      // "-" in the configuration means "no field" and is stored as an empty string. Serialize then
      // leaves the attribute out.
      if (!string.IsNullOrEmpty(_Lookup_DisplayFieldName) && _Lookup_DisplayFieldName == "-")
      {
        _Lookup_DisplayFieldName = "";
      }
    }
  }
  private string _Lookup_DisplayFieldName;

  /// <summary>
  /// Used by the lookup,  value that is going to be save back to the database
  /// </summary>
  public string Lookup_ValueFieldName
  {
    get { return _Lookup_ValueFieldName; }
    set
    {
      _Lookup_ValueFieldName = value;
      // Same rule as the display field: "-" becomes empty.
      if (!string.IsNullOrEmpty(_Lookup_ValueFieldName) && _Lookup_ValueFieldName == "-")
      {
        _Lookup_ValueFieldName = "";
      }
    }
  }
  private string _Lookup_ValueFieldName;

  /// <summary>
  /// A list of static values that populates the drop downs
  /// </summary>
  public string[] Lookup_StaticValues
  {
    // List field choices come first. Otherwise the definition is split on ";", so "Red;Green"
    // gives {"Red","Green"} and "a;;b" gives three entries including an empty one. A definition
    // starting with "=" gives no values. The result is never null.
    get
    {
      if (this.ListProperty != null && this.ListProperty.Choices != null && this.ListProperty.Choices.Length > 0)
      {
        return this.ListProperty.Choices;
      }
      else if (!string.IsNullOrEmpty(_Lookup_StaticValuesDefinition))
      {
        if (_Lookup_StaticValuesDefinition.StartsWith("="))
        {
          return new string[] { };
        }
        else
        {
          return _Lookup_StaticValuesDefinition.Split(";".ToCharArray());
        }
      }
      else
      {
        return new string[] { };
      }
    }
  }

  internal bool ChoicesFromListProperty
  {
    get { return this.ListProperty != null && this.ListProperty.Choices != null && this.ListProperty.Choices.Length > 0; }
  }


  /// <summary>
  /// When the list field defines choices, they are returned joined with ";". For example, choices
  /// {"High","Low"} give "High;Low". Serialize writes this joined form, so list choices end up in
  /// the saved file.
  /// </summary>
  public string Lookup_StaticValuesDefinition
  {
    get
    {
      if (ChoicesFromListProperty)
      {//We read the values from Property
        string items = "";
        foreach (string choice in this.ListProperty.Choices)
        {
          if (items != "")
          {
            items += ";";
          }

          items += choice;
        }

        return items;
      }
      else
      {//We take the default values                    
        return _Lookup_StaticValuesDefinition;
      }
    }
    set
    {
      _Lookup_StaticValuesDefinition = value;



    }
  }
  private string _Lookup_StaticValuesDefinition;

  /// <summary>
  /// Important, on the edit form, the will wait a little bit until the value is correctly set.
  /// In the list form, this implementation will be faster
  /// </summary>
  public bool Lookup_PreloadData
  {
    get { return _Lookup_PreloadData; }
    set { _Lookup_PreloadData = value; }
  }
  private bool _Lookup_PreloadData;

  /// <summary>
  /// Used by the lookup to allow the user enters data other than the Static Values given
  /// When this is <TRUE>, it should use the Control Type TextFillInChoice.
  /// Also, currently, it only validates if you are using a single selection control.
  /// </summary>
  public bool Lookup_AllowUserDefinedChoice
  {
    get { return _Lookup_AllowUserDefinedChoice; }
    set { _Lookup_AllowUserDefinedChoice = value; }
  }
  private bool _Lookup_AllowUserDefinedChoice;


  /// <summary>
  /// Used by the DateTime to determine if the user should also input the time
  /// </summary>
  public bool DateTime_ShowTimePortion
  {
    get { return _DateTime_ShowTimePortion; }
    set { _DateTime_ShowTimePortion = value; }
  }
  private bool _DateTime_ShowTimePortion;




  /// <summary>
  /// Some specific rules to pick the related people
  /// </summary>
  public bool People_AllowPeopleSelectionOnly
  {
    get { return _People_AllowPeopleSelectionOnly; }
    set { _People_AllowPeopleSelectionOnly = value; }
  }
  private bool _People_AllowPeopleSelectionOnly;

  /// <summary>
  /// Groupname!SubGroup, if "*" all groups will be enumerated
  /// </summary>
  public string People_SpecificGroupToSelectFrom
  {
    get { return _People_SpecificGroupToSelectFrom; }
    set { _People_SpecificGroupToSelectFrom = value; }
  }
  private string _People_SpecificGroupToSelectFrom;



  /// <summary>
  /// Email, Department, etc.
  /// </summary>
  public string People_FieldToShow
  {
    get { return _People_FieldToShow; }
    set { _People_FieldToShow = value; }
  }
  private string _People_FieldToShow;


  /// <summary>
  /// Special List Query. This query will open a Popup when user clicks the Query Grid
  /// </summary>
  public string Detail_ListQueryName
  {
    get { return _Detail_ListQueryName; }
    set { _Detail_ListQueryName = value; }
  }
  private string _Detail_ListQueryName;

  /// <summary>
  /// Unlike the Lookup_* getters, this match is case-sensitive. It also requires ParentTemplate
  /// whenever a name is set.
  /// </summary>
  public ListQuery GetListQuery()
  {
    if (!string.IsNullOrEmpty(this.Detail_ListQueryName))
    {
      foreach (var item in this.ParentTemplate.ListQueries)
      {
        if (item.Name == this.Detail_ListQueryName)
        {
          return item;
        }
      }
    }

    return null;

  }


  /// <summary>
  /// Script that is executed while ValueChanged
  /// </summary>
  public string ValueChangeScript
  {
    get { return _ValueChangeScript; }
    set { _ValueChangeScript = value; }
  }
  private string _ValueChangeScript;

  /// <summary>
  /// URL to do an HTTP POST
  /// </summary>
  public string Value_PostUrl
  {
    get { return _Value_PostUrl; }
    set { _Value_PostUrl = value; }
  }
  private string _Value_PostUrl;

  public string Value_WebServiceName
  {
    get { return _Value_WebServiceName; }
    set { _Value_WebServiceName = value; }
  }
  private string _Value_WebServiceName;

  /// <summary>
  /// Case-sensitive match; ParentTemplate must be set whenever Value_WebServiceName is set.
  /// </summary>
  public WebServiceCall GetWebServiceCall()
  {
    if (!string.IsNullOrEmpty(this.Value_WebServiceName))
    {
      foreach (var item in this.ParentTemplate.WebServiceCalls)
      {
        if (item.Name == this.Value_WebServiceName)
        {
          return item;
        }
      }
    }

    return null;

  }




  public string Value_SQLQuery
  {
    get { return _Value_SQLQuery; }
    set { _Value_SQLQuery = value; }
  }
  private string _Value_SQLQuery;

  /// <summary>
  /// Case-sensitive match on the query name; ParentTemplate must be set whenever Value_SQLQuery is
  /// set.
  /// </summary>
  public SQLQuery GetSQLQuery()
  {
    if (!string.IsNullOrEmpty(this.Value_SQLQuery))
    {
      foreach (var q in this.ParentTemplate.SQLQueries)
      {
        if (q.Name == this.Value_SQLQuery)
        {
          return q;
        }
      }
    }

    return null;
  }


  public string Value_SQLQueryField
  {
    get { return _Value_SQLQueryField; }
    set { _Value_SQLQueryField = value; }
  }
  private string _Value_SQLQueryField = "";


  public string Value_ListQueryField
  {
    get { return _Value_ListQueryField; }
    set { _Value_ListQueryField = value; }
  }
  private string _Value_ListQueryField = "";


  public string Value_WebServiceField
  {
    get { return _Value_WebServiceField; }
    set { _Value_WebServiceField = value; }
  }
  private string _Value_WebServiceField = "";



  /// <summary>
  /// Without existing controls, the new control gets no generated name.
  /// </summary>
  public FormControl() : this(null) { }

  /// <summary>
  /// Index of the parent tab within the template or dashboard
  /// </summary>
  public int Tab()
  {
    if (this.ParentTab == null)
    {
      return 0;
    }

    if (this.ParentTemplate != null)
    {
      return this.ParentTemplate.Tabs.IndexOf(this.ParentTab);
    }

    if (this.ParentDashboard != null)
    {
      return this.ParentDashboard.Tabs.IndexOf(this.ParentTab);
    }

    return 0;
  }

  /// <summary>
  /// Picks the first free default name, not one past the highest. With c_Control1 and c_Control3
  /// taken, the new name is c_Control2. When no collection is passed, Name stays "".
  /// </summary>
  public FormControl(IEnumerable<FormControl> existingItems)
  {
    this.IsEnabled = true;
    this.IsEnabledOnEdit = true;
    this.DateTime_ShowTimePortion = false;
    this.ForeColor = "Black";
    this.BackColor = "";
    this.CellBackColor = "";

    if (existingItems != null)
    {
      // Find a distinct field name. 
      int index = 1;
      // Names are compared case-sensitively, so "C_CONTROL1" does not block c_Control1.
      while (existingItems.Any(x => x.Name != null && x.Name.Equals(DefaultName(index))))
      {
        index++;
      }

      this.Name = DefaultName(index);
    }


  }

  private const string _DefaultName = "c_Control";

  private static string DefaultName(int index)
  {
    return string.Format("{0}{1}", _DefaultName, index);
  }

  /// <summary>
  /// Link the control with the List Property based on the TargetFieldName
  /// </summary>
  /// <param name="list"></param>
  internal void BindToListProperty(List list)
  {
    // Matches the list field by exact name. If there is no match, ListProperty becomes null and
    // nothing else changes.
    if (list.Fields == null || string.IsNullOrEmpty(this.TargetFieldName))
    {
      return;
    }

    this.ListProperty = list.Fields.FirstOrDefault(f => f.Name == this.TargetFieldName);
    if (this.ListProperty != null)
    {
      // Let's bind complementary information on the field

      if (ListProperty.BDCField != null)
      {
        // Missing BDC values become "", which Serialize then leaves out.
        BDCRelatedField = ListProperty.BDCField.RelatedField ?? "";
        BDCInstance = ListProperty.BDCField.SystemInstance ?? "";
        BDCFieldName = ListProperty.BDCField.BDCFieldName ?? "";
        BDCEntityName = ListProperty.BDCField.EntityName ?? "";
        BDCEntityNamespace = ListProperty.BDCField.EntityNamespace ?? "";

      }

      if (ListProperty != null)
      {
        HyperlinkFormat = ListProperty.Format;
      }

      // A required list field can only switch IsRequired on. A field that is not required never
      // clears a value set in the template.
      if (ListProperty.Required)
      {
        IsRequired = true;
      }

      if (!string.IsNullOrEmpty(ListProperty.TaxonomyHiddenFieldId))
      {
        TermSetId = ListProperty.TermSetId;
        TaxonomyHiddenFieldId = ListProperty.TaxonomyHiddenFieldId;

        TaxonomyHiddenFieldName = "";
        // The hidden taxonomy field is found by id regardless of case. If it is not found,
        // TaxonomyHiddenFieldName stays "".
        Field f = list.Fields.FirstOrDefault(a => a.ID.ToLower(Utils.CI_US) == this.TaxonomyHiddenFieldId.ToLower(Utils.CI_US));
        if (f != null)
        {
          TaxonomyHiddenFieldName = f.Name;
        }

        AnchorId = ListProperty.AnchorId;
        IsPathRendered = ListProperty.IsPathRendered;

        IsTaxonomyKeyword = ListProperty.IsTaxonomyKeyword;


      }

    }

  }

  /// <summary>
  /// Read the Serialization information from an external file (TemplateName.config)
  /// </summary>
  /// <param name="c"></param>
  public void Deserialize(XElement c)
  {

    //Control Type
    string _Type = "";
    if (c.Attribute("Type") != null)
    {
      _Type = c.Attribute("Type").Value;
    }

    // Older control type names from saved templates are mapped to their current equivalents, so
    // the rest of the program only has to handle the newer names. A missing Type attribute leaves
    // ControlType as "", not the "TextBox" the field starts with.
    this.ControlType = _Type;

    //Control Type conversions
    if (ControlType == "WebServiceDataGrid")
    {
      ControlType = "DataGrid";
    }
    else if (ControlType == "ListDataGrid")
    {
      ControlType = "DataGrid";
    }
    else if (ControlType == "ActionButton")
    {
      ControlType = "Button";
    }
    else if (ControlType == "DocumentList")
    {
      ControlType = "DocumentGrid";
    }
    else if (ControlType == "HtmlContent")
    {
      ControlType = "Label";
    }
    else if (ControlType == "FillInChoiceCombo")
    {
      ControlType = "ComboBox";
    }
    else if (ControlType == "UpDownNumberTextBox")
    {
      ControlType = "NumberTextBox";
    }
    else if (ControlType == "MultiManagedMetadataPicker")
    {
      ControlType = "TextBox";
    }
    else if (ControlType == "ManagedMetadataPicker")
    {
      ControlType = "TextBox";
    }
    else if (ControlType == "ManagedMetadataTextBox")
    {
      ControlType = "TextBox";
    }
    else if (ControlType == "MultiRadioButtons")
    {
      ControlType = "RadioButtons";
    }
    else if (ControlType == "MultiChoiceCheckboxes")
    {
      ControlType = "CheckBoxes";
    }
    else if (ControlType == "SliderControl")
    {
      ControlType = "Slider";
    }
    else if (ControlType == "TreeViewLookupPicker")
    {
      ControlType = "LookupPicker";
    }


    //Which tab this control belongs
    if (c.Attribute("Section") != null)
    {
      this.Section = c.Attribute("Section").Value;
    }

    //Form Helpers

    if (c.Attribute("Name") != null)
    {
      this.Name = c.Attribute("Name").Value ?? "";
    }

    if (c.Attribute("Value") != null)
    {
      this.Value = c.Attribute("Value").Value ?? "";
    }

    if (c.Attribute("DefaultValue") != null)
    {
      this.DefaultValue = c.Attribute("DefaultValue").Value ?? "";
    }

    if (c.Attribute("CalculationFormula") != null)
    {
      this.CalculationFormula = c.Attribute("CalculationFormula").Value ?? "";
    }

    if (c.Attribute("EnabledFormula") != null)
    {
      this.EnabledFormula = c.Attribute("EnabledFormula").Value ?? "";
    }

    if (c.Attribute("VisibilityFormula") != null)
    {
      this.VisibilityFormula = c.Attribute("VisibilityFormula").Value ?? "";
    }

    //List Helpers
    if (c.Attribute("TargetFieldName") != null)
    {
      this.TargetFieldName = c.Attribute("TargetFieldName").Value ?? "";
    }
    if (c.Attribute("BDCEntityName") != null)
    {
      this.BDCEntityName = c.Attribute("BDCEntityName").Value ?? "";
    }
    if (c.Attribute("BDCFieldName") != null)
    {
      this.BDCFieldName = c.Attribute("BDCFieldName").Value ?? "";
    }
    if (c.Attribute("BDCInstance") != null)
    {
      this.BDCInstance = c.Attribute("BDCInstance").Value ?? "";
    }
    if (c.Attribute("BDCRelatedField") != null)
    {
      this.BDCRelatedField = c.Attribute("BDCRelatedField").Value ?? "";
    }

    if (c.Attribute("BDCEntityNamespace") != null)
    {
      this.BDCEntityNamespace = c.Attribute("BDCEntityNamespace").Value ?? "";
    }

    if (c.Attribute("TermSetId") != null)
    {
      this.TermSetId = c.Attribute("TermSetId").Value ?? "";
    }

    if (c.Attribute("AnchorId") != null)
    {
      this.AnchorId = c.Attribute("AnchorId").Value ?? "";
    }

    if (c.Attribute("IsTaxonomyKeyword") != null)
    {
      // Unlike the other flags, bool.Parse accepts "true" in any case but throws on any other
      // text. That exception leaves Deserialize with the control only partly loaded.
      this.IsTaxonomyKeyword = bool.Parse(c.Attribute("IsTaxonomyKeyword").Value);
    }

    if (c.Attribute("TermsForTagging") != null)
    {
      this.TermsForTagging = bool.Parse(c.Attribute("TermsForTagging").Value);
    }

    if (c.Attribute("LabelForControl") != null)
    {
      this.LabelForControl = c.Attribute("LabelForControl").Value ?? "";
    }

    // Grid Controls
    int _GridRow = 0;
    // This local value is the fallback when the GridRow attribute is present but not an integer.
    // In that case GridRow becomes 0.
    int _GridColumn = 0;
    if (c.Attribute("GridRow") != null)
    {
      try
      {
        this.GridRow = Convert.ToInt32(c.Attribute("GridRow").Value);
        _GridRow = this.GridRow;
      }
      catch
      {
        this.GridRow = _GridRow;
      }

    }
    else
    {
      this.GridRow = _GridRow;
    }


    if (c.Attribute("GridColumn") != null)
    {
      try
      {
        this.GridColumn = Convert.ToInt32(c.Attribute("GridColumn").Value);
        _GridColumn = this.GridColumn;
      }
      catch
      {
        this.GridColumn = _GridColumn;
      }

    }
    else
    {
      this.GridColumn = _GridColumn; ;
    }


    if (c.Attribute("GridColumnSpan") != null)
    {
      try
      {
        // A span that cannot be parsed falls back to 1, meaning no merge.
        this.GridColumnSpan = Convert.ToInt32(c.Attribute("GridColumnSpan").Value);
      }
      catch
      {
        this.GridColumnSpan = 1;
      }

    }
    else
    {
      this.GridColumnSpan = 1;
    }

    if (c.Attribute("GridRowSpan") != null)
    {
      try
      {
        this.GridRowSpan = Convert.ToInt32(c.Attribute("GridRowSpan").Value);
      }
      catch
      {
        this.GridRowSpan = 1;
      }
    }
    else
    {
      this.GridRowSpan = 1;
    }


    // Size for regular controls

    this.Width = 0;
    // Width, Height and Margin are reset before reading, so loading into a reused instance never
    // keeps an old size. A value that cannot be converted quietly stays 0.
    if (c.Attribute("Width") != null)
    {
      try
      {
        this.Width = Convert.ToInt32(c.Attribute("Width").Value);
      }
      catch { }
    }

    this.Height = 0;
    if (c.Attribute("Height") != null)
    {
      try
      {
        this.Height = Convert.ToInt32(c.Attribute("Height").Value);
      }
      catch { }
    }

    this.Margin = 0;
    if (c.Attribute("Margin") != null)
    {
      try
      {
        this.Margin = Convert.ToInt32(c.Attribute("Margin").Value);
      }
      catch { }
    }



    // Text alignment
    this.HAlignment = "left"; //Default
    // When the attribute is missing, the default here is "left", not the field initializer's
    // "stretch".
    if (c.Attribute("HAlignment") != null)
    {
      try
      {
        this.HAlignment = c.Attribute("HAlignment").Value;
      }
      catch { }
    }

    this.VAlignment = "center"; //Default
    if (c.Attribute("VAlignment") != null)
    {
      try
      {
        this.VAlignment = c.Attribute("VAlignment").Value;
      }
      catch { }
    }

    if (c.Attribute("TextMultiLine") != null)
    {
      // Flags are true only for the exact text "True", the form Serialize writes. "true" or "1"
      // reads as false.
      this.TextMultiLine = c.Attribute("TextMultiLine").Value == "True";
    }

    if (c.Attribute("IsRequired") != null)
    {
      this.IsRequired = c.Attribute("IsRequired").Value == "True";
    }

    if (c.Attribute("IsCalculated") != null)
    {
      this.IsCalculated = c.Attribute("IsCalculated").Value == "True";
    }

    if (c.Attribute("CalculateForNewItemsOnly") != null)
    {
      this.CalculateForNewItemsOnly = c.Attribute("CalculateForNewItemsOnly").Value == "True";
    }

    if (c.Attribute("IsEnabled") != null)
    {
      this.IsEnabled = c.Attribute("IsEnabled").Value == "True";
    }

    if (c.Attribute("IsHidden") != null)
    {
      this.IsHidden = c.Attribute("IsHidden").Value == "True";
    }

    // This runs after the IsHidden attribute has been read, so a control with no Section is hidden
    // even if the file says IsHidden="False".
    if (string.IsNullOrEmpty(this.Section))
    {
      this.IsHidden = true;
    }

    if (c.Attribute("IsEnabledOnEdit") != null)
    {
      this.IsEnabledOnEdit = c.Attribute("IsEnabledOnEdit").Value == "True";
    }

    if (c.Attribute("CellBackColor") != null)
    {
      this.CellBackColor = c.Attribute("CellBackColor").Value;
    }

    if (c.Attribute("ForeColor") != null)
    {
      this.ForeColor = c.Attribute("ForeColor").Value;
    }

    if (c.Attribute("BackColor") != null)
    {
      this.BackColor = c.Attribute("BackColor").Value;
    }


    if (c.Attribute("FontBold") != null)
    {
      this.FontBold = c.Attribute("FontBold").Value == "True";
    }

    if (c.Attribute("FontItalics") != null)
    {
      this.FontItalics = c.Attribute("FontItalics").Value == "True";
    }

    if (c.Attribute("FontSize") != null)
    {
      double result = 0;
      // FontSize is parsed with the same culture used to write it, so a decimal such as 10.5 reads
      // back the same on any server locale. Unparsable text leaves FontSize unchanged.
      if (double.TryParse(c.Attribute("FontSize").Value, System.Globalization.NumberStyles.Number, Utils.CI_US, out result))
      {
        this.FontSize = result;
      }
    }

    //Other Helpers
    if (c.Attribute("Lookup_Entity") != null)
    {
      this.Lookup_Entity = c.Attribute("Lookup_Entity").Value ?? "";
    }
    if (c.Attribute("Lookup_Url") != null)
    {
      this.Lookup_Url = c.Attribute("Lookup_Url").Value ?? "";
    }

    if (c.Attribute("Lookup_ListId") != null)
    {
      // SharePoint List as Lookup
      //value = [Web URL] + "|" + ListId
      this.Lookup_ListId = c.Attribute("Lookup_ListId").Value ?? "";
    }

    if (c.Attribute("Lookup_SQLQuery") != null)
    {
      this.Lookup_SQLQuery = c.Attribute("Lookup_SQLQuery").Value ?? "";
    }

    if (c.Attribute("Lookup_WebService") != null)
    {
      this.Lookup_WebService = c.Attribute("Lookup_WebService").Value ?? "";
    }

    if (c.Attribute("Lookup_ListQuery") != null)
    {
      // SharePoint List Query as Lookup
      this.Lookup_ListQuery = c.Attribute("Lookup_ListQuery").Value ?? "";
    }

    if (c.Attribute("Lookup_ViewId") != null)
    {
      // ViewId to be applied on the Lookup
      this.Lookup_ViewId = c.Attribute("Lookup_ViewId").Value ?? "";
    }



    if (c.Attribute("Lookup_Criteria") != null)
    {
      this.SetLookupCriteriaFromString(c.Attribute("Lookup_Criteria").Value ?? "");
    }



    if (c.Attribute("Lookup_ConstraintSourceFieldName") != null)
    {
      this.Lookup_ConstraintSourceFieldName = c.Attribute("Lookup_ConstraintSourceFieldName").Value ?? "";

    }

    if (c.Attribute("Lookup_ConstraintTargetFieldName") != null)
    {
      this.Lookup_ConstraintTargetFieldName = c.Attribute("Lookup_ConstraintTargetFieldName").Value ?? "";

    }

    if (c.Attribute("Lookup_ConstraintQueryType") != null)
    {
      this.Lookup_ConstraintQueryType = c.Attribute("Lookup_ConstraintQueryType").Value ?? "";

    }

    if (c.Attribute("Lookup_DisplayFieldName") != null)
    {
      this.Lookup_DisplayFieldName = c.Attribute("Lookup_DisplayFieldName").Value ?? "";
    }

    if (c.Attribute("Lookup_ValueFieldName") != null)
    {
      this.Lookup_ValueFieldName = c.Attribute("Lookup_ValueFieldName").Value ?? "";
    }

    if (c.Attribute("Lookup_StaticValues") != null)
    {
      // The raw definition is stored. When the bound list field has its own choices, those take
      // precedence when the value is read back.
      this.Lookup_StaticValuesDefinition = c.Attribute("Lookup_StaticValues").Value;
    }

    if (c.Attribute("Lookup_AllowUserDefinedChoice") != null)
    {
      this.Lookup_AllowUserDefinedChoice = c.Attribute("Lookup_AllowUserDefinedChoice").Value == "True";
    }

    if (c.Attribute("Lookup_PreloadData") != null)
    {
      this.Lookup_PreloadData = c.Attribute("Lookup_PreloadData").Value == "True";
    }

    if (c.Attribute("DateTime_ShowTimePortion") != null)
    {
      this.DateTime_ShowTimePortion = c.Attribute("DateTime_ShowTimePortion").Value == "True";
    }



    if (c.Attribute("People_AllowPeopleSelectionOnly") != null)
    {
      this.People_AllowPeopleSelectionOnly = c.Attribute("People_AllowPeopleSelectionOnly").Value == "True";
    }

    if (c.Attribute("People_SpecificGroupToSelectFrom") != null)
    {
      this.People_SpecificGroupToSelectFrom = c.Attribute("People_SpecificGroupToSelectFrom").Value ?? "";
    }

    if (c.Attribute("People_FieldToShow") != null)
    {
      this.People_FieldToShow = c.Attribute("People_FieldToShow").Value ?? "";
    }

    if (c.Attribute("Value_PostUrl") != null)
    {
      this.Value_PostUrl = c.Attribute("Value_PostUrl").Value ?? "";
    }

    if (c.Attribute("Detail_ListQueryName") != null)
    {
      this.Detail_ListQueryName = c.Attribute("Detail_ListQueryName").Value ?? "";
    }

    if (c.Attribute("Value_WebServiceName") != null)
    {
      this.Value_WebServiceName = c.Attribute("Value_WebServiceName").Value ?? "";
    }


    if (c.Attribute("Value_SQLQuery") != null)
    {
      this.Value_SQLQuery = c.Attribute("Value_SQLQuery").Value ?? "";
    }

    if (c.Attribute("Value_SQLQueryField") != null)
    {
      this.Value_SQLQueryField = c.Attribute("Value_SQLQueryField").Value ?? "";
    }

    if (c.Attribute("Value_ListQueryField") != null)
    {
      this.Value_ListQueryField = c.Attribute("Value_ListQueryField").Value ?? "";
    }

    if (c.Attribute("Value_WebServiceField") != null)
    {
      this.Value_WebServiceField = c.Attribute("Value_WebServiceField").Value ?? "";
    }



    if (c.Attribute("ExtraConfiguration") != null)
    {
      this.ExtraConfiguration = c.Attribute("ExtraConfiguration").Value ?? "";
    }

    // Properties is only replaced when the bag parses and holds at least one entry. A parse
    // failure is swallowed and leaves Properties as it was.
    ConfigurationBag bag = new ConfigurationBag();
    if (!string.IsNullOrEmpty(this.ExtraConfiguration))
    {
      try
      {
        bag.Deserialize(this.ExtraConfiguration);
        if (bag.Count > 0)
        {
          this.Properties = bag;
        }

      }
      catch { }

    }

    // The script is kept in a child element rather than an attribute. This matches how Serialize
    // writes it after the opening tag.
    XElement sVCScript = c.Element("ValueChangeScript");
    if (sVCScript != null)
    {
      ValueChangeScript = sVCScript.Value;
    }

    // Hidden controls lose their Section. Because of the check above, a control without a Section
    // is always hidden after loading, so the two states stay tied together both ways.
    if (this.IsHidden == true)
    {
      this.Section = ""; //placing it even outside the defined collection
    }

  }

  /// <summary>
  /// Write the information to an external file (TemplateName.config)
  /// </summary>
  /// <returns></returns>
  public string Serialize()
  {
    //This code will be save back the controls

    StringBuilder sb = new StringBuilder();

    sb.Append("<Control Type=\"" + this.ControlType + "\" ");

    if (!string.IsNullOrEmpty(this.Name))
    {
      sb.Append("Name=\"" + Utils.ClearXml(this.Name) + "\" ");
    }

    // GridRow and GridColumn are written even when they are 0. Deserialize reads them back as 0
    // when they are missing or not numeric.
    if (this.GridRow >= 0)
    {
      sb.Append("GridRow=\"" + this.GridRow.ToString() + "\" ");
    }

    if (this.GridColumn >= 0)
    {
      sb.Append("GridColumn=\"" + this.GridColumn.ToString() + "\" ");
    }

    // Spans are only written above 1, because the reader restores 1 when the attribute is absent
    // or unparsable.
    if (this.GridColumnSpan > 1)
    {
      sb.Append("GridColumnSpan=\"" + this.GridColumnSpan.ToString() + "\" ");
    }

    if (this.GridRowSpan > 1)
    {
      sb.Append("GridRowSpan=\"" + this.GridRowSpan.ToString() + "\" ");
    }

    // Sizes of 0 or less are left out, and the reader resets them to 0, so a negative value comes
    // back as 0.
    if (this.Width > 0)
    {
      sb.Append("Width=\"" + this.Width.ToString() + "\" ");
    }

    if (this.Height > 0)
    {
      sb.Append("Height=\"" + this.Height.ToString() + "\" ");
    }

    if (this.Margin > 0)
    {
      sb.Append("Margin=\"" + this.Margin.ToString() + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Section))
    {
      sb.Append("Section=\"" + Utils.ClearXml(this.Section) + "\" ");
    }
    else
    {
      // This sets IsHidden on the object itself before the IsHidden attribute is written further
      // down, so a control without a Section is saved as hidden and stays hidden after calling
      // Serialize.
      this.IsHidden = true;
    }

    // Both alignments are always written. Deserialize falls back to "left" while a new instance
    // starts with "stretch", so writing them every time keeps the value the same across a save and
    // reload.
    sb.Append("HAlignment=\"" + this.HAlignment.ToString() + "\" ");
    sb.Append("VAlignment=\"" + this.VAlignment.ToString() + "\" ");

    if (!string.IsNullOrEmpty(this.Value))
    {
      sb.Append("Value=\"" + Utils.ClearXml(this.Value) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.DefaultValue))
    {
      sb.Append("DefaultValue=\"" + Utils.ClearXml(this.DefaultValue) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.CalculationFormula))
    {
      sb.Append("CalculationFormula=\"" + Utils.ClearXml(this.CalculationFormula) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.EnabledFormula))
    {
      sb.Append("EnabledFormula=\"" + Utils.ClearXml(this.EnabledFormula) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.VisibilityFormula))
    {
      sb.Append("VisibilityFormula=\"" + Utils.ClearXml(this.VisibilityFormula) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.TargetFieldName))
    {
      sb.Append("TargetFieldName=\"" + Utils.ClearXml(this.TargetFieldName) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.BDCEntityName))
    {
      sb.Append("BDCEntityName=\"" + Utils.ClearXml(this.BDCEntityName) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.BDCFieldName))
    {
      sb.Append("BDCFieldName=\"" + Utils.ClearXml(this.BDCFieldName) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.BDCInstance))
    {
      sb.Append("BDCInstance=\"" + Utils.ClearXml(this.BDCInstance) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.BDCRelatedField))
    {
      sb.Append("BDCRelatedField=\"" + Utils.ClearXml(this.BDCRelatedField) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.BDCEntityNamespace))
    {
      sb.Append("BDCEntityNamespace=\"" + Utils.ClearXml(this.BDCEntityNamespace) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.LabelForControl))
    {
      sb.Append("LabelForControl=\"" + Utils.ClearXml(this.LabelForControl) + "\" ");
    }

    if (this.TextMultiLine == true)
    {
      sb.Append("TextMultiLine=\"True\" ");
    }

    if (this.IsEnabled == false)
    {
      sb.Append("IsEnabled=\"False\" ");
    }

    if (this.IsEnabledOnEdit == false)
    {
      sb.Append("IsEnabledOnEdit=\"False\" ");
    }

    if (this.IsRequired == true)
    {
      sb.Append("IsRequired=\"True\" ");
    }

    if (this.IsCalculated == true)
    {
      sb.Append("IsCalculated=\"True\" ");
    }

    if (this.CalculateForNewItemsOnly == true)
    {
      sb.Append("CalculateForNewItemsOnly=\"True\" ");
    }

    if (this.IsHidden == true)
    {
      sb.Append("IsHidden=\"True\" ");
    }

    // Empty color strings are left out, and Deserialize then keeps the constructor defaults.
    if (this.CellBackColor != "")
    {
      sb.Append("CellBackColor=\"" + this.CellBackColor + "\" ");
    }

    if (this.FontBold == true)
    {
      sb.Append("FontBold=\"True\" ");
    }

    if (this.FontItalics == true)
    {
      sb.Append("FontItalics=\"True\" ");
    }

    if (this.FontSize != null)
    {
      // Written with the same culture Deserialize uses to read it.
      sb.Append("FontSize=\"" + this.FontSize.Value.ToString(Utils.CI_US) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_Entity))
    {
      sb.Append("Lookup_Entity=\"" + Utils.ClearXml(this.Lookup_Entity) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_Url))
    {
      sb.Append("Lookup_Url=\"" + Utils.ClearXml(this.Lookup_Url) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_ListId))
    {
      sb.Append("Lookup_ListId=\"" + Utils.ClearXml(this.Lookup_ListId) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_SQLQuery))
    {
      sb.Append("Lookup_SQLQuery=\"" + Utils.ClearXml(this.Lookup_SQLQuery) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_WebService))
    {
      sb.Append("Lookup_WebService=\"" + Utils.ClearXml(this.Lookup_WebService) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_ListQuery))
    {
      sb.Append("Lookup_ListQuery=\"" + Utils.ClearXml(this.Lookup_ListQuery) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_ViewId))
    {
      //CheckBox also accepts Lookup_ViewId
      sb.Append("Lookup_ViewId=\"" + Utils.ClearXml(this.Lookup_ViewId) + "\" ");
    }

    // Empty or null criteria are left out; on load, the property then stays null.
    if (this.Lookup_Criteria != null && this.Lookup_Criteria.Length > 0)
    {
      sb.Append("Lookup_Criteria=\"" + Utils.ClearXml(this.LookupCriteriaAsString()) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_DisplayFieldName))
    {
      sb.Append("Lookup_DisplayFieldName=\"" + Utils.ClearXml(this.Lookup_DisplayFieldName) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_ValueFieldName))
    {
      sb.Append("Lookup_ValueFieldName=\"" + Utils.ClearXml(this.Lookup_ValueFieldName) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_ConstraintSourceFieldName))
    {
      sb.Append("Lookup_ConstraintSourceFieldName=\"" + Utils.ClearXml(this.Lookup_ConstraintSourceFieldName) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_ConstraintTargetFieldName))
    {
      sb.Append("Lookup_ConstraintTargetFieldName=\"" + Utils.ClearXml(this.Lookup_ConstraintTargetFieldName) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Lookup_ConstraintQueryType))
    {
      sb.Append("Lookup_ConstraintQueryType=\"" + Utils.ClearXml(this.Lookup_ConstraintQueryType) + "\" ");
    }

    // The getter is used here, so choices from a bound list field are what get written.
    if (!string.IsNullOrEmpty(this.Lookup_StaticValuesDefinition))
    {
      sb.Append("Lookup_StaticValues=\"" + Utils.ClearXml(this.Lookup_StaticValuesDefinition) + "\" ");
    }

    if (this.Lookup_PreloadData == true)
    {
      sb.Append("Lookup_PreloadData=\"True\" ");
    }

    if (!string.IsNullOrEmpty(this.TermSetId))
    {
      sb.Append("TermSetId=\"" + Utils.ClearXml(this.TermSetId) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.AnchorId))
    {
      sb.Append("AnchorId=\"" + Utils.ClearXml(this.AnchorId) + "\" ");
    }

    if (this.IsTaxonomyKeyword == true)
    {
      sb.Append("IsTaxonomyKeyword=\"True\" ");
    }

    if (this.TermsForTagging == true)
    {
      sb.Append("TermsForTagging=\"True\" ");
    }

    if (this.ForeColor != "")
    {
      sb.Append("ForeColor=\"" + this.ForeColor + "\" ");
    }


    if (this.BackColor != "")
    {
      sb.Append("BackColor=\"" + this.BackColor + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Value_PostUrl))
    {
      sb.Append("Value_PostUrl=\"" + Utils.ClearXml(this.Value_PostUrl) + "\" ");
    }

    if (this.DateTime_ShowTimePortion == true)
    {
      sb.Append("DateTime_ShowTimePortion=\"True\" ");
    }

    if (this.People_AllowPeopleSelectionOnly == true)
    {
      sb.Append("People_AllowPeopleSelectionOnly=\"True\" ");
    }

    if (this.Lookup_AllowUserDefinedChoice == true)
    {
      sb.Append("Lookup_AllowUserDefinedChoice=\"True\" ");
    }

    if (!string.IsNullOrEmpty(this.People_SpecificGroupToSelectFrom))
    {
      sb.Append("People_SpecificGroupToSelectFrom=\"" + Utils.ClearXml(this.People_SpecificGroupToSelectFrom) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.People_FieldToShow))
    {
      sb.Append("People_FieldToShow=\"" + Utils.ClearXml(this.People_FieldToShow) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Detail_ListQueryName))
    {
      sb.Append("Detail_ListQueryName=\"" + Utils.ClearXml(this.Detail_ListQueryName) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Value_WebServiceName))
    {
      sb.Append("Value_WebServiceName=\"" + Utils.ClearXml(this.Value_WebServiceName) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Value_SQLQuery))
    {
      sb.Append("Value_SQLQuery=\"" + Utils.ClearXml(this.Value_SQLQuery) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Value_ListQueryField))
    {
      sb.Append("Value_ListQueryField=\"" + Utils.ClearXml(this.Value_ListQueryField) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Value_SQLQueryField))
    {
      sb.Append("Value_SQLQueryField=\"" + Utils.ClearXml(this.Value_SQLQueryField) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.Value_WebServiceField))
    {
      sb.Append("Value_WebServiceField=\"" + Utils.ClearXml(this.Value_WebServiceField) + "\" ");
    }

    if (!string.IsNullOrEmpty(this.ExtraConfiguration))
    {
      sb.Append("ExtraConfiguration=\"" + Utils.ClearXml(this.ExtraConfiguration) + "\" ");
    }

    // The opening tag is closed only after every attribute has been added; child elements must
    // follow this line.
    sb.Append(" >\n");

    //Additional Data

    if (!string.IsNullOrEmpty(ValueChangeScript))
    {
      sb.Append("<ValueChangeScript>");
      sb.Append(Utils.ClearXml(ValueChangeScript));
      sb.Append("</ValueChangeScript>");
    }


    sb.Append("</Control>\n");


    return sb.ToString();
  }
    }
}
