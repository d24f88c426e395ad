/*
 * Holds the settings of one form control and connects them to the rendered control stored in
 * Control. Most properties store a value and raise PropertyChanged through PropertyChange. Some
 * are instead computed from ListProperty or from the owning FormTemplate's list queries, SQL
 * queries and web service calls. Values are read and written through the IInputControl behind
 * Control. LoadListQuery, LoadWebService, LoadSQLQuery and LoadWebPost each fetch a value from
 * outside and write it back through SetValue. IsDepedentOn and its two siblings report which
 * parameters a control's formulas and queries refer to, and Clone copies the settings without the
 * rendered control or parent links.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerForms.Lib.WSData;
using ListQuery = BELRELIO.PowerForms.Core.ListQuery;
using SQLQuery = BELRELIO.PowerForms.Core.SQLQuery;
using WebServiceCall = BELRELIO.PowerForms.Core.WebServiceCall;
using SearchSpec = BELRELIO.PowerForms.Core.SearchSpec;
using SQLQueryParameter = BELRELIO.PowerForms.Core.SQLQueryParameter;

using System.ComponentModel;
using System.Text;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Media;

namespace BELRELIO.PowerForms
{
    /// <summary>
    /// Most settings follow one pattern: a private field, plus a setter that stores the value and
    /// then calls PropertyChange with the property's name. The exceptions normalise the value
    /// first, derive it from ListProperty, or raise no PropertyChanged at all. DuringInit, the
    /// dirty flags, the auto-properties and Lookup_StaticValuesDefinition are among those that
    /// raise none.
    /// </summary>
    public class FormControl : INotifyPropertyChanged, IFormControl
    {
        /// <summary>
        /// Both dirty flags start true, so a new control reports that it needs drawing and its data
        /// source loading until a caller sets them false. Nothing in this class clears them.
        /// </summary>
        private bool _IsDirty = true;
        private bool _IsDatasourceDirty = true;

        #region " Busy "
        public event EventHandler BusyChanged;
        private bool _IsBusy;
        public bool IsBusy
        {
            get { return _IsBusy; }
            set
            {
                // BusyChanged fires only on an actual transition, so setting IsBusy to true twice
                // raises it once. It passes null EventArgs, so handlers must not read from e.
                if(_IsBusy != value)
                {
                    _IsBusy = value;
                    if (BusyChanged != null)
                        BusyChanged(this, null);
                }
            }
        }
        #endregion

        #region " Is Dirty - should redraw if dirty "
        public bool IsDirty
        {
            get { return _IsDirty; }
            set { _IsDirty = value; }
        }

        public bool IsDatasourceDirty
        {
            get { return _IsDatasourceDirty; }
            set { _IsDatasourceDirty = value; }
        }
        #endregion

        #region " Suspend sync control to lib while controls are being initialized  "
        private bool _DuringInit = false;
        /// <summary>
        /// A plain flag with no side effects here: setting it suspends nothing by itself, and
        /// callers have to check it.
        /// </summary>
        public bool DuringInit
        {
            get { return _DuringInit; }
            set { _DuringInit = value; }
        }
        #endregion

        #region " Extra "
        private object _Control = null;

        public DataLoader LookupLoader;

        public object Tag { get; set; }

        // in manual mode, IsEnabled is set from C# but not from server
        public bool ManualEnabledState { get; set; }

        // in manual mode, Visibility is set from C# but not from server
        public bool ManualVisibleState { get; set; }

        // set value when lookup loading is complete
        internal bool ShouldSetValueAfterLookupLoaded { get; set; }
        /// <summary>
        /// SetValueOnLookupLoaded fills this and the flag above as a pair. The stored value only
        /// matters while ShouldSetValueAfterLookupLoaded is true.
        /// </summary>
        internal string ValueToSetAfterLookupLoaded { get; set; }

        /// <summary>
        /// Re-raises the rendered control's LookupLoaded as this FormControl's own event, so
        /// subscribers get the FormControl as sender rather than the rendered control.
        /// </summary>
        private void ControlLookupLoaded(object sender, EventArgs e)
        {
            OnLookupLoaded();
        }

        /// <summary>
        /// Does the same forwarding for value changes. SetValue also raises ValueChanged directly,
        /// for a control that has not been laid out yet.
        /// </summary>
        private void ControlValueChanged(object sender, EventArgs e)
        {
            if (ValueChanged != null)
                ValueChanged(this, null);
        }

        /// <summary>
        /// Public so code outside the rendered control can announce that lookup data is ready. It
        /// raises the event with null EventArgs.
        /// </summary>
        public void OnLookupLoaded()
        {
            if (LookupLoaded != null)
                LookupLoaded(this, null);
        }

        /// <summary>
        /// Rendered form control on design surface
        /// </summary>
        public object Control
        {
            get
            {
                return _Control;
            }
            set
            {
                // Assigning the instance that is already stored returns before any wiring, so
                // repeated assignment of one control leaves its handlers unchanged.
                if (_Control != null && _Control.Equals(value))
                    return;

                // Detach from the outgoing control first; otherwise it would keep forwarding
                // LookupLoaded and value changes to this FormControl after being replaced.
                if (_Control != null && _Control is IInputControl)
                {
                    // remove handler
                    var oldIInputControl = _Control as IInputControl;
                    oldIInputControl.LookupLoaded -= ControlLookupLoaded;
                    oldIInputControl.InputControlValueChanged -= ControlValueChanged;
                }

                // Null is accepted here. The old handlers are already removed and none of the type
                // checks below match, which leaves the FormControl with no rendered control.
                _Control = value;

                if (_Control is IInputControl)
                {
                    var newIInputControl = _Control as IInputControl;
                    // Only IInputControl implementations get the forwarding handlers. Other
                    // rendered objects, such as a DataGrid, raise neither event through this
                    // class.
                    newIInputControl.LookupLoaded += ControlLookupLoaded;
                    newIInputControl.InputControlValueChanged += ControlValueChanged;
                }

                if (_Control is Control)
                {
                    Control control = _Control as Control;
                    if (control != null)
                    {
                        // The first time the rendered control takes focus, the owning template's
                        // Loaded flag is switched on. ParentTemplate must be assigned before the
                        // user can focus the control, because the handler uses it without a null
                        // check.
                        control.GotFocus += (s, e) =>
                        {
                            if (!ParentTemplate.Loaded) ParentTemplate.Loaded = true;
                        };
                    }
                }
            }
        }
        #endregion

        #region " Events "
        /// <summary>
        /// Both events carry this FormControl as sender and null EventArgs, whether they come from
        /// the forwarding handlers, OnLookupLoaded or SetValue.
        /// </summary>
        public event EventHandler LookupLoaded;
        public event EventHandler ValueChanged;
        #endregion

        #region " ListProperty "
        /// <summary>
        /// When this is assigned, several members read from it instead of their own storage:
        /// TextMode, AppendText, IsPercentage, IsTaxonomyControl, Lookup_StaticValues and
        /// Lookup_StaticValuesDefinition.
        /// </summary>
        public Lib.WSData.Field ListProperty { get; set; }
        #endregion

        #region " Designer Properties "

        /// <summary>
        /// Prefix for generated names; DefaultName appends a 1-based index to it.
        /// </summary>
        private const string _DefaultName = "c_Control";
        
        public FormControl() : this(null) { }

        /// <summary>
        /// Sets defaults that differ from the field initialisers: ForeColor becomes "Black", and
        /// each instance gets its own validation rules. A generated name is assigned only when
        /// existingItems is given; the parameterless constructor, which Clone uses, leaves Name as
        /// "".
        /// </summary>
        public FormControl(IEnumerable<FormControl> existingItems)
        {
            this.IsEnabled = true;
            this.IsEnabledOnEdit = true;
            this.DateTime_ShowTimePortion = false;

            ValidationRules = new FormControlValueAttributes();

            ForeColor = "Black";
            BackColor = "";
            CellBackColor = "";

            if (existingItems != null)
            {
                // find an used name
                int i = 1;
                // Finds the lowest free index, not the one after the highest. With c_Control1 and
                // c_Control3 present, i stops at 2 and the new name is c_Control2. Equals makes
                // the match case-sensitive, and entries with a null Name never match.
                while (existingItems.Any(x => x.Name != null && x.Name.Equals(DefaultName(i))))
                    i++;

                Name = DefaultName(i);
            }
        }

        /// <summary>
        /// For index 4 this yields "c_Control4".
        /// </summary>
        private static string DefaultName(int index)
        {
            return string.Format("{0}{1}", _DefaultName, index);
        }

        public void LoadLookupData()
        {
            LoadLookupData(null, null);
        }

        /// <summary>
        /// Passes the constraint field and its value to the rendered control together with a query
        /// type and an operator; the parameterless overload sends null for both. Does nothing when
        /// the rendered control is not an IInputControl.
        /// </summary>
        public void LoadLookupData(string fieldname, string fieldValue)
        {
            IInputControl control = Control as IInputControl;
            if (control != null)
            {
                // The operator is always Equals. The query type stays Text unless
                // Lookup_ConstraintQueryType holds a non-empty value.
                var queryType = "Text";
                var queryOperator = "Equals";

                if (!string.IsNullOrEmpty(Lookup_ConstraintQueryType))
                {
                    queryType = Lookup_ConstraintQueryType;
                }

                // After the load call, the same value is also stored in ConstraintFieldValue on
                // the rendered control for multistep lookups.
                control.LoadLookupData(fieldname, fieldValue, queryType, queryOperator);

                // assign to control for multistep lookup
                control.ConstraintFieldValue = fieldValue;
            }
        }

        /// <summary>
        /// Khi set typed value la obj khong phai string (vd nhu Nullable(of DateTime)) thi no se luu gia tri "0001-01-01..." vao gia tri control
        /// vi vay cach gan gia tri phai ep ve dang string tuong duong ngay truoc khi luu.
        /// </summary>
        /// <param name="obj"></param>
        public void SetTypedValue(object obj)
        {
            // Turns a typed value into the string that SetValue stores. Null goes straight to
            // SetValue(null), which reaches the rendered control as an empty string.
            if (obj == null)
            {
                SetValue(null);
                return;
            }

            // A boxed DateTime? that has a value arrives here as a plain DateTime, so it takes
            // this branch too; one without a value arrived as null above.
            if (obj is DateTime)
            {
                // Uses a fixed year-month-day pattern with 24-hour time and seconds, passing
                // Localizer.CI_US, so the text does not follow the thread's current culture.
                SetValue(((DateTime)obj).ToString("yyyy-MM-dd HH:mm:ss", Localizer.CI_US));
            }
            else if (obj is double)
            {
                // Doubles and decimals are also formatted with Localizer.CI_US, so their number
                // format does not depend on the current culture.
                SetValue(((double)obj).ToString(Localizer.CI_US));
            }
            else if (obj is decimal)
            {
                SetValue(((decimal)obj).ToString(Localizer.CI_US));
            }
            else
            {
                // Any other type, such as int or bool, is turned into its ToString text by the
                // string concatenation.
                SetValue(obj + "");
            }
        }

        /// <summary>
        /// Only records the value and sets the flag; the rendered control is not touched now.
        /// </summary>
        public void SetValueOnLookupLoaded(string value)
        {
            ValueToSetAfterLookupLoaded = value;
            ShouldSetValueAfterLookupLoaded = true;
        }

        /// <summary>
        /// Writes the value to the rendered control and, when the text changed, may raise
        /// ValueChanged itself. Does nothing when no control is attached or the control is not an
        /// IInputControl, such as a DataGrid.
        /// </summary>
        public void SetValue(object VAL)
        {
            if (Control == null) return;

            if (Control is IInputControl)
            {
                IInputControl inputControl = Control as IInputControl;
                // The previous value is read before writing so the change test below can compare
                // before and after. A null value is treated as empty text.
                string originalValue = inputControl.GetValue();
                if (originalValue == null)
                    originalValue = "";

                // Concatenation turns null into "" and anything else into its ToString. So setting
                // null on an empty control is not a change: both sides are "" and no event is
                // raised.
                string newValue = VAL + "";
                inputControl.SetValue(newValue);

                if (newValue != originalValue)
                {
                    // Calling InputControlValueChanged if control has not been rendered yet. Normally, InputControlValueChanged is called by event raised from LookupLoaded or LookupCompleted
                    // because we want to update the value just after caching process. Sometimes we don't have a chance to trigger this event such as editing a record,
                    // we set value from SP value but we can't access cached DataItems. ==> The best way to check if the control has been rendered is to base on ActualWidth and ActualHeight.
                    var control = inputControl as Control;
                    // ValueChanged is raised here only when both ActualWidth and ActualHeight are
                    // zero, that is, before the control has been laid out. Otherwise the change is
                    // left to the rendered control's own InputControlValueChanged, which
                    // ControlValueChanged forwards.
                    if (control != null && control.ActualHeight == 0 && control.ActualWidth == 0 && ValueChanged != null)
                    {
                        ValueChanged(this, null);
                    }
                }
            }
        }

        /// <summary>
        /// Returns null when no control is attached and "" when the control is not an
        /// IInputControl. Otherwise it returns whatever the control returns, which may itself be
        /// null.
        /// </summary>
        public string GetValue()
        {
            if (Control == null) return null;

            string val = "";
            if (Control is IInputControl)
            {
                IInputControl inputControl = Control as IInputControl;
                val = inputControl.GetValue();
            }
            return val;
        }

        /// <summary>
        /// Gives the same three-way result as GetValue, but asks the control for its display text
        /// rather than its stored value.
        /// </summary>
        public string GetDisplayValue()
        {
            if (Control == null) return null;

            string val = "";
            if (Control is IInputControl)
            {
                IInputControl inputControl = Control as IInputControl;
                val = inputControl.GetDisplayValue();
            }
            return val;
        }

        /// <summary>
        /// Input controls clear themselves, and a DataGrid is cleared by dropping its ItemsSource.
        /// Any other control type is left as it is.
        /// </summary>
        public void ClearValue()
        {
            if (Control == null) return;

            if (Control is IInputControl)
            {
                IInputControl input = Control as IInputControl;
                input.ClearValue();
            }
            else if (Control is DataGrid)
            {
                DataGrid grid = Control as DataGrid;
                grid.ItemsSource = null;
            }
        }

        /// <summary>
        /// Posts to Value_PostUrl and writes the response into the control. A null or empty URL
        /// returns at once without posting.
        /// </summary>
        public void LoadWebPost()
        {
            if (string.IsNullOrEmpty(Value_PostUrl)) return;

            string url = Value_PostUrl;

            WebHelper helper = new WebHelper();
            // The completion handler is attached before Post starts, so a response that arrives
            // quickly is not missed.
            helper.PostCompleted += (s, value) =>
            {
                SetValue(value);
            };
            // The URL passes through ParentTemplate.FixFormula before posting. IsDepedentOn looks
            // for parameters in this same Value_PostUrl text.
            url = ParentTemplate.FixFormula(url);
            helper.Post(url);
        }

        // store load list query
        private List<ListQueryLoader> ListQueryLoaders = new List<ListQueryLoader>();
        /// <summary>
        /// ListQueryLoaders holds the list-query requests still in flight for this control. locker
        /// guards both the list and each loader's Ignore flag, because completions can arrive while
        /// a new request is being added.
        /// </summary>
        private object locker = new object();
        /// <summary>
        /// Runs the detail list query named by Detail_ListQueryName and writes one value from its
        /// first result row into the control. Only the most recent call's result is applied.
        /// </summary>
        public void LoadListQuery()
        {
            ListQuery qry = GetListQuery();
            if (qry == null) return;
            // The template's query is cloned so the loader gets its own instance rather than the
            // one held in ParentTemplate.ListQueries.
            qry = qry.Clone();

            ListQueryLoader loader = new ListQueryLoader(qry);
            lock (locker)
            {
                // replace with a new instance query
                if (ListQueryLoaders.Count > 0)
                {
                    // Every earlier pending loader is marked Ignore before the new one joins the
                    // list. With calls A, B and C in quick succession, A and B are ignored once C
                    // is added, so if B finishes after C its rows are dropped and C's value stays.
                    foreach (ListQueryLoader l in ListQueryLoaders)
                        l.Ignore = true;
                }
                ListQueryLoaders.Add(loader);
            }

            // The handler takes the same lock, so marking loaders Ignore and handling a completion
            // never interleave.
            loader.LoadCompleted += (s, e) =>
            {
                lock (locker)
                {
                    string val = "";
                    ListQueryLoader ldr = s as ListQueryLoader;

                    // An ignored loader skips SetValue but still reaches the removal step below,
                    // so the list does not keep finished requests.
                    if (ldr.Ignore == false)
                    {
                        // only use the latest query result
                        if (e.DataItems.Count > 0)
                        {
                            // Value selection order is the column named in Value_ListQueryField,
                            // then the query's first attribute, then the first value of the first
                            // row. An empty result leaves val as "", so SetValue clears the
                            // control.
                            if (!string.IsNullOrEmpty(Value_ListQueryField))
                            {
                                val = e.DataItems[0].GetValue(Value_ListQueryField) + "";
                            }
                            else
                            {
                                if (ldr.Query.Attributes.Count > 0)
                                {
                                    val = e.DataItems[0].GetValue(ldr.Query.Attributes[0]) + "";
                                }
                                else if (e.DataItems[0].Values.Count > 0)
                                {
                                    // Appending "" turns a null cell value into the empty string.
                                    val = e.DataItems[0].Values[0].Value + "";
                                }
                            }
                        }

                        SetValue(val);
                    }

                    // remove completed request
                    if (ListQueryLoaders.Contains(ldr))
                        ListQueryLoaders.Remove(ldr);
                }
            };

            // The completion handler was attached before Load starts, so a quick completion is
            // still handled.
            loader.Load(ParentTemplate);
        }

        /// <summary>
        /// Runs the web service named by Value_WebServiceName on a clone of its definition and
        /// writes one field of the first returned item into the control. No Ignore tracking is
        /// kept, so when calls overlap each completion writes its value, in the order they finish.
        /// </summary>
        public void LoadWebService()
        {
            WebServiceCall call = GetWebServiceCall();
            if (call == null) return;
            call = call.Clone();

            WebServiceRequest request = new WebServiceRequest(call);
            request.CallCompleted += (s, e) =>
            {
                string val = "";
                // Null or empty DataItems leaves val as "", which clears the control. Otherwise
                // the field is chosen as in LoadListQuery: Value_WebServiceField, then the call's
                // first attribute, then the first value.
                if (e.DataItems != null && e.DataItems.Count > 0)
                {
                    WebServiceCall thecall = (s as WebServiceRequest).Call;

                    if (!string.IsNullOrEmpty(Value_WebServiceField))
                    {
                        val = e.DataItems[0].GetValue(Value_WebServiceField);
                    }
                    else
                    {
                        if (thecall.Attributes.Count() > 0)
                        {
                            val = e.DataItems[0].GetValue(thecall.Attributes[0]);
                        }
                        else if (e.DataItems[0].Values.Count > 0)
                        {
                            val = e.DataItems[0].Values[0].Value;
                        }
                    }
                }

                // The result is handed to the UI dispatcher with BeginInvoke, since the completion
                // may arrive off the UI thread and SetValue touches the rendered control.
                Deployment.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                {
                    SetValue(val);
                }));
            };

            request.Load(ParentTemplate);
        }

        /// <summary>
        /// Runs the SQL query named by Value_SQLQuery through a DataLoader built for the query's
        /// Url and ListId. Each parameter value goes through ParentTemplate.FixFormula first.
        /// </summary>
        public void LoadSQLQuery()
        {
            SQLQuery sqlQuery = GetSQLQuery();
            if (sqlQuery == null) return;
            sqlQuery = sqlQuery.Clone();

            DataLoader loader = new DataLoader(sqlQuery.Url, sqlQuery.ListId);
            // The cloned query is kept in the loader's Tag.
            loader.Tag = sqlQuery;
            loader.LoadCompleted += (s, e) =>
                {
                    string val = "";
                    // Uses Value_SQLQueryField if it is set, else the first value of the first
                    // row; unlike the list and web-service paths, there is no attribute fallback.
                    // No rows gives "", which clears the control.
                    if (e.DataItems != null && e.DataItems.Count > 0)
                    {
                        if (!string.IsNullOrEmpty(Value_SQLQueryField))
                        {
                            val = e.DataItems[0].GetValue(Value_SQLQueryField);
                        }
                        else if (e.DataItems[0].Values.Count > 0)
                        {
                            val = e.DataItems[0].Values[0].Value;
                        }
                    }

                    Deployment.Current.Dispatcher.BeginInvoke(new System.Action(() =>
                    {
                        SetValue(val);
                    }));
                };

            // Parameters are built after the handler is attached and just before the query runs.
            // Names pass through unchanged, while values go through FixFormula; IsDepedentOn scans
            // these same values.
            List<FieldValue> parameters = new List<FieldValue>();
            foreach (SQLQueryParameter para in sqlQuery.Parameters)
            {
                var fieldValue = new FieldValue
                {
                    Name = para.Name,
                    Value = ParentTemplate.FixFormula(para.Value)
                };
                parameters.Add(fieldValue);
            }

            loader.LoadSqlQuery(sqlQuery.Url, sqlQuery.ListId, sqlQuery.Query, parameters.ToArray());
        }

        /// <summary>
        /// Returns null in every case; the rendered control is assigned through the Control
        /// property instead.
        /// </summary>
        public IInputControl CreateInputControl()
        {
            // using the servicecontrol.CreateControl instead
            return null;
        }

        /// <summary>
        /// Also returns null for every combination of arguments.
        /// </summary>
        public UIElement CreateControl(bool isNewRecord, bool isDesigner)
        {
            return null;
        }

        /// <summary>
        /// Builds a detached copy of the settings. Control, the parent section, tab and template,
        /// Tag and event subscribers are not copied, and ValidationRules is the clone's own
        /// instance from the constructor.
        /// </summary>
        public FormControl Clone()
        {
            // The parameterless constructor generates no name, so the clone takes the source's
            // Name below and shares it until the caller renames it.
            FormControl rst = new FormControl
            {
                BDCEntityName = BDCEntityName,
                BDCFieldName = BDCFieldName,
                BDCInstance = BDCInstance,
                BDCRelatedField = BDCRelatedField,
                BDCEntityNamespace = BDCEntityNamespace,
                AnchorId = AnchorId,
                BackColor = BackColor,
                CalculationFormula = CalculationFormula,
                CellBackColor = CellBackColor,
                ControlType = ControlType,
                DateTime_ShowTimePortion = DateTime_ShowTimePortion,
                DefaultValue = DefaultValue,
                Detail_ListQueryName = Detail_ListQueryName,
                EnabledFormula = EnabledFormula,
                ExtraConfiguration = ExtraConfiguration,
                FontBold = FontBold,
                FontItalics = FontItalics,
                FontSize = FontSize,
                ForeColor = ForeColor,
                GridColumn = GridColumn,
                GridColumnSpan = GridColumnSpan,
                GridRowSpan = GridRowSpan,
                GridRow = GridRow,
                HAlignment = HAlignment,
                Height = Height,
                HyperlinkFormat = HyperlinkFormat,
                IsCalculated = IsCalculated,
                IsEnabled = IsEnabled,
                IsEnabledOnEdit = IsEnabledOnEdit,
                IsHidden = IsHidden,
                IsRequired = IsRequired,
                LabelForControl = LabelForControl,
                ListProperty = ListProperty,
                Lookup_AllowUserDefinedChoice = Lookup_AllowUserDefinedChoice,
                Lookup_ConstraintQueryType = Lookup_ConstraintQueryType,
                Lookup_ConstraintSourceFieldName = Lookup_ConstraintSourceFieldName,
                Lookup_ConstraintTargetFieldName = Lookup_ConstraintTargetFieldName,
                Lookup_DisplayFieldName = Lookup_DisplayFieldName,
                Lookup_Entity = Lookup_Entity,
                Lookup_ListId = Lookup_ListId,
                Lookup_WebService = Lookup_WebService,
                Lookup_SQLQuery = Lookup_SQLQuery,
                Lookup_PreloadData = Lookup_PreloadData,
                Lookup_Url = Lookup_Url,
                Lookup_ValueFieldName = Lookup_ValueFieldName,
                Lookup_ViewId = Lookup_ViewId,
                Name = Name,
                People_AllowPeopleSelectionOnly = People_AllowPeopleSelectionOnly,
                People_FieldToShow = People_FieldToShow,
                People_SpecificGroupToSelectFrom = People_SpecificGroupToSelectFrom,
                Tab = Tab,
                TargetFieldName = TargetFieldName,
                TextMultiLine = TextMultiLine,
                VAlignment = VAlignment,
                Value = Value,
                Value_PostUrl = Value_PostUrl,
                Value_WebServiceName = Value_WebServiceName,
                Value_SQLQuery = Value_SQLQuery,
                Value_SQLQueryField = Value_SQLQueryField,
                Value_ListQueryField = Value_ListQueryField,
                Value_WebServiceField = Value_WebServiceField,
                VisibilityFormula = VisibilityFormula,
                Width = Width,
                CalculateForNewItemsOnly = CalculateForNewItemsOnly,
                TaxonomyHiddenFieldId = TaxonomyHiddenFieldId,
                IsTaxonomyKeyword = IsTaxonomyKeyword,
                TermsForTagging = TermsForTagging

            };

            // Assigned after the initialiser. The setter stores the raw text, while the clone's
            // getter still prefers ListProperty.Choices, which the initialiser already copied.
            rst.Lookup_StaticValuesDefinition = Lookup_StaticValuesDefinition;
            // Criteria are copied by writing them out as '|' and ';' separated text and parsing
            // that back, so the clone gets new SearchSpec objects instead of sharing the source's
            // array. The round trip relies on no part of a criterion containing ';' or '|'.
            rst.SetLookupCriteriaFromString(LookupCriteriaAsString());

            return rst;
        }

        /// <summary>
        /// Marks the control hidden and detaches it from its section and tab. ParentTemplate stays
        /// set, so the template-based lookups such as GetSQLQuery still have a template to search.
        /// </summary>
        public void Hide()
        {
            IsHidden = true;

            // The control is removed before ParentSection is cleared, because afterwards there
            // would be no section to remove it from.
            if (ParentSection != null)
                ParentSection.Controls.Remove(this);

            ParentSection = null;
            ParentTab = null;
        }

        #endregion

        #region " MOSS Interaction "

        /// <summary>
        /// Backing fields for the bound settings below. Their initial values are the defaults a new
        /// control starts with, for example a TextBox control type spanning one grid row and one
        /// column at position 0,0.
        /// </summary>
        private string _Value;
        private string _Name = "";
        private string _ControlType = "TextBox";
        private string _TargetFieldName;
        private string _TermSetId;

        private string _AnchorId;

        private bool _IsPathRendered;
        private string _TaxonomyHiddenFieldId;

        private bool _IsTaxonomyKeyword;
        private bool _TermsForTagging;

        // Display Control Properties
        // "UrlMode", "FullUrl", "ImageAndValues", "ValuesOnly", "LinkOnly", "NoAttNo"
        private string _HyperlinkFormat;

        // Layout Control Properties
        private int _GridRow = 0;
        private int _GridColumn = 0;
        private int _GridRowSpan = 1;
        private int _GridColumnSpan = 1;
        private int _Margin = 0;

        // Tab & Focus Properties
        private int _Tab = 0;

        // Size Control Properties
        private int _Width = 0;
        private int _Height = 0;

        // Font Control Options
        private bool _FontBold = false;
        private bool _FontItalics = false;
        private double? _FontSize = null;
        private string _ForeColor = "black";
        private string _BackColor = "";
        private string _CellBackColor = "";
        private string _HAlignment = "Stretch";
        private string _VAlignment = "Center";

        // Text Control Options
        private bool _TextMultiLine = false;
        /// <summary>
        /// _TextMode is used only while ListProperty is null; see TextMode.
        /// </summary>
        private string _TextMode = "Undefined";
        // "Plain", "RichText", "FullHtml"

        // Extra Properties, not saved in MOSS List XML
        private string _ExtraConfiguration;

        /// <summary>
        /// Links to the owning section, tab and template. Hide clears the first two, and many
        /// methods here use ParentTemplate without checking it for null.
        /// </summary>
        public FormSection ParentSection { get; set; }
        public FormTab ParentTab { get; set; }
        public FormTemplate ParentTemplate { get; set; }

        public string SectionId { get; set; }

        // Text Control Options
        public string TextMode
        {
            // With no ListProperty the stored _TextMode is returned. Otherwise the mode follows
            // the list field: RichText false gives Plain, RichTextMode "compatible" gives RichText
            // and "fullhtml" gives FullHtml, compared in lower case. Any other or null mode falls
            // back to Plain.
            get
            {
                if (ListProperty == null)
                    return _TextMode;

                if (ListProperty.RichText == false)
                    return "Plain";
                else
                {
                    if (ListProperty.RichText && ListProperty.RichTextMode != null && ListProperty.RichTextMode.ToLower(Localizer.CI_US) == "compatible")
                        return "RichText";
                    else if (ListProperty.RichText && ListProperty.RichTextMode != null && ListProperty.RichTextMode.ToLower(Localizer.CI_US) == "fullhtml")
                        return "FullHtml";
                    else
                        return "Plain";
                }
            }
            // Writes are ignored while ListProperty is set, so the list field's setting cannot be
            // overridden from here, and no PropertyChanged is raised.
            set
            {
                if (ListProperty == null)
                    _TextMode = value;
            }
        }

        // Number Control Options
        public bool AppendText
        {
            // Both number options read false when no ListProperty is attached; otherwise they
            // mirror the list field.
            get
            {
                if (ListProperty == null)
                    return false;

                return ListProperty.AppendText;
            }
        }
        public bool IsPercentage
        {
            get
            {
                if (ListProperty == null)
                    return false;

                return ListProperty.Percentage;
            }
        }

        /////////////////////////////////////////////////////////////////////////////
        // Computed properties

        public bool IsHiddenTaxonomyField()
        {
            // True when another control in the template has this control's TargetFieldName as its
            // TaxonomyHiddenFieldName, that is, when this is the hidden field some other control
            // refers to. The control itself is skipped, and a missing template gives false.
            if (ParentTemplate == null)
                return false;

            foreach (FormControl sibling in ParentTemplate.Controls)
            {
                if (sibling == this)
                    continue;

                // Each sibling's TaxonomyHiddenFieldName is computed by scanning the list's
                // fields. So this check walks every control and, for each one, the template's
                // field list.
                if (sibling.TaxonomyHiddenFieldName == this.TargetFieldName)
                    return true;
            }
            return false;
        }

        #endregion

        #region " Binding  "
        
        private bool _IsEnabled = true;
        private bool _IsEnabledOnEdit = true;
        private string _LabelForControl = "";
        private string _DefaultValue = "";

        /// <summary>
        /// Changing Name checks nothing for uniqueness; only the names generated by the constructor
        /// avoid collisions. ReloadValue uses the current Name.
        /// </summary>
        public string Name
        {
            get { return _Name; }
            set
            {
                _Name = value;
                PropertyChange("Name");
            }
        }

        /// <summary>
        /// Value is a stored setting announced through PropertyChanged. It is separate from the
        /// rendered control's value, which GetValue reads and SetValue writes.
        /// </summary>
        public string Value
        {
            get { return _Value; }
            set
            {
                _Value = value;
                PropertyChange("Value");
            }
        }

        public string ControlType
        {
            get { return _ControlType; }
            set
            {
                _ControlType = value;
                PropertyChange("ControlType");
            }
        }

        public string TargetFieldName
        {
            get { return _TargetFieldName; }
            set
            {
                _TargetFieldName = value;
                PropertyChange("TargetFieldName");
            }
        }

        // Extra binding
        public string BDCInstance { get; set; }
        public string BDCEntityName { get; set; }
        public string BDCRelatedField { get; set; }
        public string BDCFieldName { get; set; }
        public string BDCEntityNamespace { get; set; }
        public bool NotSaved { get; set; }

        public string TermSetId
        {
            get { return _TermSetId; }
            set
            {
                _TermSetId = value;
                PropertyChange("TermSetId");
            }
        }

        public string AnchorId
        {
            get { return _AnchorId; }
            set
            {
                _AnchorId = value;
                PropertyChange("AnchorId");
            }
        }

        public bool IsPathRendered
        {
            get { return _IsPathRendered; }
            set
            {
                _IsPathRendered = value;
                PropertyChange("IsPathRendered");
            }
        }

        /// <summary>
        /// Compares ListProperty.Type in lower case against the single and multi taxonomy field
        /// type names. No ListProperty means false.
        /// </summary>
        public bool IsTaxonomyControl
        {
            get
            {
                if (ListProperty == null)
                    return false;

                string type = ListProperty.Type.ToLower(Localizer.CI_US);
                if (type == "taxonomyfieldtype"  || type == "taxonomyfieldtypemulti")
                    return true;

                return false;
            }
        }

        public string TaxonomyHiddenFieldId
        {
            get { return _TaxonomyHiddenFieldId; }
            set
            {
                _TaxonomyHiddenFieldId = value;

                // refire both of these since the hidden field name changes based on this value:
                PropertyChange("TaxonomyHiddenFieldId");
                PropertyChange("TaxonomyHiddenFieldName");
            }
        }
        
        /// <summary>
        /// Resolves TaxonomyHiddenFieldId to a field name by comparing it as a GUID against each
        /// field ID in the template's list, so differences in letter case or formatting between the
        /// two strings do not matter. An empty id, a missing template or list, or no match all
        /// yield "".
        /// </summary>
        public string TaxonomyHiddenFieldName
        {
            get
            {
                if (string.IsNullOrEmpty(TaxonomyHiddenFieldId))
                    return "";

                if (ParentTemplate == null || ParentTemplate.MossList == null)
                    return "";

                // The Guid constructor throws FormatException when the id is not GUID text,
                // instead of returning "". Fields with an empty ID are skipped before the same
                // parse in the loop.
                Guid userGuid = new Guid(TaxonomyHiddenFieldId);

                foreach (Field field in ParentTemplate.MossList.Fields)
                {
                    if (string.IsNullOrEmpty(field.ID))
                        continue;

                    Guid fieldGuid = new Guid(field.ID);

                    if (fieldGuid.Equals(userGuid))
                        return field.Name;
                }

                return "";
            }
        }

        public bool IsTaxonomyKeyword
        {
            get { return _IsTaxonomyKeyword; }
            set
            {
                _IsTaxonomyKeyword = value;

                PropertyChange("IsTaxonomyKeyword");
            }
        }
                
        public bool TermsForTagging
        {
            get { return _TermsForTagging; }
            set
            {
                _TermsForTagging = value;
                PropertyChange("TermsForTagging");
            }
        }


        // Display Control Properties
        // "UrlMode", "FullUrl", "ImageAndValues", "ValuesOnly", "LinkOnly", "NoAttNo"
        public string HyperlinkFormat
        {
            get { return _HyperlinkFormat; }
            set
            {
                _HyperlinkFormat = value;
                PropertyChange("HyperlinkFormat");
            }
        }

        // Layout Control Properties
        public int GridRow
        {
            get { return _GridRow; }
            set
            {
                _GridRow = value;
                PropertyChange("GridRow");
            }
        }
        public int GridColumn
        {
            get { return _GridColumn; }
            set
            {
                _GridColumn = value;
                PropertyChange("GridColumn");
            }
        }
        public int GridRowSpan
        {
            get { return _GridRowSpan; }
            set
            {
                _GridRowSpan = value;
                PropertyChange("GridRowSpan");
            }
        }
        public int GridColumnSpan
        {
            get { return _GridColumnSpan; }
            set
            {
                _GridColumnSpan = value;
                PropertyChange("GridColumnSpan");
            }
        }
        public int Margin
        {
            get { return _Margin; }
            set
            {
                _Margin = value;
                PropertyChange("Margin");
            }
        }


        // Tab & Focus Properties
        public int Tab
        {
            get { return _Tab; }
            set
            {
                _Tab = value;
                PropertyChange("Tab");
            }
        }

        // Size Control Properties
        public int Width
        {
            get { return _Width; }
            set
            {
                _Width = value;
                PropertyChange("Width");
            }
        }
        public int Height
        {
            get { return _Height; }
            set
            {
                _Height = value;
                PropertyChange("Height");
            }
        }


        // Font Control Options
        public bool FontBold
        {
            get { return _FontBold; }
            set
            {
                _FontBold = value;
                PropertyChange("FontBold");
            }
        }
        public bool FontItalics
        {
            get { return _FontItalics; }
            set
            {
                _FontItalics = value;
                PropertyChange("FontItalics");
            }
        }
        public double? FontSize
        {
            get { return _FontSize; }
            set
            {
                _FontSize = value;
                PropertyChange("FontSize");
            }
        }
        /// <summary>
        /// The colour and alignment getters, like ExtraConfiguration, turn a stored null into "".
        /// Readers never see null, even after a caller assigns it.
        /// </summary>
        public string ForeColor
        {
            get { return _ForeColor == null ? "" : _ForeColor; }
            set
            {
                _ForeColor = value;
                PropertyChange("ForeColor");
            }
        }
        public string BackColor
        {
            get { return _BackColor == null ? "" : _BackColor; }
            set
            {
                _BackColor = value;
                PropertyChange("BackColor");
            }
        }
        public string CellBackColor
        {
            get { return _CellBackColor == null ? "" : _CellBackColor; }
            set
            {
                _CellBackColor = value;
                PropertyChange("CellBackColor");
            }
        }
        public string HAlignment
        {
            get { return _HAlignment == null ? "" : _HAlignment; }
            set
            {
                _HAlignment = value;
                PropertyChange("HAlignment");
            }
        }
        public string VAlignment
        {
            get { return _VAlignment == null ? "" : _VAlignment; }
            set
            {
                _VAlignment = value;
                PropertyChange("VAlignment");
            }
        }


        // Text Control Options
        public bool TextMultiLine
        {
            get { return _TextMultiLine; }
            set
            {
                _TextMultiLine = value;
                PropertyChange("TextMultiLine");
            }
        }

        // Extra Properties, not saved in MOSS List XML
        public string ExtraConfiguration
        {
            get { return _ExtraConfiguration == null ? "" : _ExtraConfiguration; }
            set
            {
                _ExtraConfiguration = value;
                PropertyChange("ExtraConfiguration");
            }
        }

        // Other Common Properties
        public bool IsEnabled
        {
            get { return _IsEnabled; }
            set
            {
                _IsEnabled = value;
                PropertyChange("IsEnabled");
            }
        }

        public bool IsEnabledOnEdit
        {
            get { return _IsEnabledOnEdit; }
            set
            {
                _IsEnabledOnEdit = value;
                PropertyChange("IsEnabledOnEdit");
            }
        }

        public string LabelForControl
        {
            get { return _LabelForControl; }
            set
            {
                _LabelForControl = value;
                PropertyChange("LabelForControl");
            }
        }

        public string DefaultValue
        {
            get { return _DefaultValue; }
            set
            {
                _DefaultValue = value;
                PropertyChange("DefaultValue");
            }
        }

        /// <summary>
        /// A public field rather than a property, so replacing it raises no PropertyChanged. Every
        /// FormControl gets a fresh instance from the constructor.
        /// </summary>
        public FormControlValueAttributes ValidationRules;

        private bool _IsRequired = false;
        public bool IsRequired
        {
            get { return _IsRequired; }
            set
            {
                _IsRequired = value;
                PropertyChange("IsRequired");
            }
        }
        private bool _IsHidden = false;
        public bool IsHidden
        {
            get { return _IsHidden; }
            set
            {
                _IsHidden = value;
                PropertyChange("IsHidden");
            }
        }

        private bool _IsCalculated = false;
        public bool IsCalculated
        {
            get { return _IsCalculated; }
            set
            {
                _IsCalculated = value;
                PropertyChange("IsCalculated");
            }
        }
        private bool _CalculateForNewItemsOnly = false;
        public bool CalculateForNewItemsOnly
        {
            get { return _CalculateForNewItemsOnly; }
            set
            {
                _CalculateForNewItemsOnly = value;
                PropertyChange("CalculateForNewItemsOnly");
            }
        }
        private string _CalculationFormula;
        public string CalculationFormula
        {
            get { return _CalculationFormula; }
            set
            {
                _CalculationFormula = value;
                PropertyChange("CalculationFormula");
            }
        }

        private string _EnabledFormula;
        public string EnabledFormula
        {
            get { return _EnabledFormula; }
            set
            {
                _EnabledFormula = value;
                PropertyChange("EnabledFormula");
            }
        }
        private string _VisibilityFormula;
        public string VisibilityFormula
        {
            get { return _VisibilityFormula; }
            set
            {
                _VisibilityFormula = value;
                PropertyChange("VisibilityFormula");
            }
        }

        // Lookup Properties
        private string _Lookup_Entity;
        public string Lookup_Entity
        {
            get { return _Lookup_Entity; }
            set
            {
                _Lookup_Entity = value;
                PropertyChange("Lookup_Entity");
            }
        }

        private string _Lookup_Url;
        public string Lookup_Url
        {
            get { return _Lookup_Url; }
            set
            {
                _Lookup_Url = value;
                PropertyChange("Lookup_Url");
            }
        }

        /// <summary>
        /// Resolves the stored Lookup_Url through the owning template, so ParentTemplate must be
        /// set.
        /// </summary>
        public string GetLookupUrl()
        {
            return ParentTemplate.GetUrl(Lookup_Url);
        }

        private string _Lookup_SQLQuery;
        public string Lookup_SQLQuery
        {
            get { return _Lookup_SQLQuery; }
            set
            {
                _Lookup_SQLQuery = value;
                PropertyChange("Lookup_SQLQuery");
            }
        }

        private string _Lookup_WebService;
        public string Lookup_WebService
        {
            get { return _Lookup_WebService; }
            set
            {
                _Lookup_WebService = value;
                PropertyChange("Lookup_WebService");
            }
        }

        /// <summary>
        /// Finds the template's SQL query whose name matches Lookup_SQLQuery, lowercasing both with
        /// Localizer.CI_US; the first match wins. No template, no name or no match gives null, and
        /// GetLookupWebService and GetLookupListQuery follow the same pattern over their own
        /// collections.
        /// </summary>
        public SQLQuery GetLookupSQLQuery()
        {
            if (ParentTemplate == null || string.IsNullOrEmpty(Lookup_SQLQuery))
                return null;

            foreach (SQLQuery qry in ParentTemplate.SQLQueries)
            {
                if (qry.Name.ToLower(Localizer.CI_US) == Lookup_SQLQuery.ToLower(Localizer.CI_US))
                    return qry;
            }

            return null;
        }

        public WebServiceCall GetLookupWebService()
        {
            if (ParentTemplate == null || string.IsNullOrEmpty(Lookup_WebService))
                return null;

            foreach (WebServiceCall call in ParentTemplate.WebServiceCalls)
            {
                if (call.Name.ToLower(Localizer.CI_US) == Lookup_WebService.ToLower(Localizer.CI_US))
                    return call;
            }

            return null;
        }

        private string _Lookup_ListQuery;
        public string Lookup_ListQuery
        {
            get { return _Lookup_ListQuery; }
            set
            {
                _Lookup_ListQuery = value;
                PropertyChange("Lookup_ListQuery");
            }
        }

        public ListQuery GetLookupListQuery()
        {
            if (ParentTemplate == null || string.IsNullOrEmpty(Lookup_ListQuery))
                return null;

            foreach (ListQuery qry in ParentTemplate.ListQueries)
            {
                if (qry.Name.ToLower(Localizer.CI_US) == Lookup_ListQuery.ToLower(Localizer.CI_US))
                    return qry;
            }

            return null;
        }

        private string _Lookup_ListId;
        /// <summary>
        /// The id is uppercased only when it parses as a GUID, so lowercase and uppercase GUID text
        /// end up as the same string. A value that is not a GUID is stored exactly as given.
        /// </summary>
        public string Lookup_ListId
        {
            get { return _Lookup_ListId; }
            set
            {
                _Lookup_ListId = value;
                Guid lookupListId;
                if (!string.IsNullOrEmpty(_Lookup_ListId) && Guid.TryParse(_Lookup_ListId, out lookupListId))
                {
                    _Lookup_ListId = _Lookup_ListId.ToUpper(Localizer.CI_US);
                }
                PropertyChange("Lookup_ListId");
            }
        }

        private string _Lookup_ViewId;
        /// <summary>
        /// Unlike Lookup_ListId, any non-empty view id is uppercased, whether it is a GUID or not.
        /// </summary>
        public string Lookup_ViewId
        {
            get { return _Lookup_ViewId; }
            set
            {
                _Lookup_ViewId = value;
                if (!string.IsNullOrEmpty(_Lookup_ViewId))
                {
                    _Lookup_ViewId = _Lookup_ViewId.ToUpper(Localizer.CI_US);
                }
                PropertyChange("Lookup_ViewId");
            }
        }


        private SearchSpec[] _Lookup_Criteria;
        public SearchSpec[] Lookup_Criteria
        {
            get { return _Lookup_Criteria; }
            set
            {
                _Lookup_Criteria = value;
                PropertyChange("Lookup_Criteria");
            }
        }

        // ((title;'{current item name}';equals;;and;;|author;'{current user}';equals;;and)
        public string LookupCriteriaAsString()
        {
            // Writes one segment per criterion, joined by '|', each with eight ';'-separated
            // parts: field, value, operator, type, clause, Yes or No for IgnoreBlank, "(" or "",
            // and ")" or "". For example, field Title, value x, Equals, Text, AND, IgnoreBlank
            // true and a left parenthesis only give Title;x;Equals;Text;AND;Yes;(; and null
            // criteria give "".
            if (Lookup_Criteria == null)
                return "";

            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < Lookup_Criteria.Length; i++)
            {
                // The separator goes before every segment but the first, so the text has no
                // leading or trailing '|'.
                if (i > 0)
                    sb.Append("|");

                sb.Append(string.Format("{0};{1};{2};{3};{4};{5};{6};{7}", Lookup_Criteria[i].FieldName, Lookup_Criteria[i].FieldValue,
                    Lookup_Criteria[i].Operator, Lookup_Criteria[i].Type, Lookup_Criteria[i].Clause, Lookup_Criteria[i].IgnoreBlank ? "Yes" : "No",
                    Lookup_Criteria[i].LeftParenthesis ? "(" : "", Lookup_Criteria[i].RightParenthesis ? ")" : ""));
            }
            return sb.ToString();
        }

        /// <summary>
        /// Parses the format written by LookupCriteriaAsString and always replaces Lookup_Criteria
        /// with a new array. Null or empty text leaves an empty array rather than null.
        /// </summary>
        public void SetLookupCriteriaFromString(string criteria)
        {
            List<SearchSpec> list = new List<SearchSpec>();
            if (!string.IsNullOrEmpty(criteria))
            {
                string[] arrCrit = criteria.Split("|".ToCharArray());
                foreach (string strCrit in arrCrit)
                {
                    // Blank segments, such as the one after a trailing '|', are skipped.
                    if (strCrit.Trim() == "")
                        continue;

                    string[] parm = strCrit.Split(";".ToCharArray());
                    // A segment needs at least field, value, operator and type; shorter segments
                    // are dropped without error. Missing trailing parts take defaults: clause AND,
                    // IgnoreBlank false, no parentheses.
                    if (parm.Length >= 4)
                    {
                        string fieldName = parm[0].Trim();
                        string fieldVal = parm[1].Trim();
                        string op = parm[2].Trim();
                        string chtyp = parm[3].Trim();

                        string cl = "AND";
                        // Only "or", in any letter case, selects OR; anything else, including an
                        // empty part, becomes AND. This part and the later ones are not trimmed,
                        // so " or" stays AND.
                        if (parm.Length > 4 && parm[4].ToLower(Localizer.CI_US) == "or")
                            cl = "OR";

                        bool IgnoreBlank = false;
                        if (parm.Length > 5)
                        {
                            IgnoreBlank = parm[5].ToLower(Localizer.CI_US) == "yes";
                        }

                        // An empty operator part becomes Equals; a non-empty one is kept as
                        // written, letter case included.
                        var newOp = "Equals"; // default value
                        if (!string.IsNullOrEmpty(op))
                        {
                            newOp = op;
                        }

                        var lp = false;
                        if (parm.Length > 6)
                        {
                            // Parentheses count only when the part is exactly "(" or ")", which is
                            // what LookupCriteriaAsString writes.
                            lp = parm[6] == "(";
                        }

                        var rp = false;
                        if (parm.Length > 7)
                        {
                            rp = parm[7] == ")";
                        }

                        SearchSpec spec = new SearchSpec
                        {
                            FieldName = fieldName,
                            FieldValue = fieldVal,
                            Operator = newOp,
                            Type = chtyp,
                            Clause = cl,
                            IgnoreBlank = IgnoreBlank,
                            LeftParenthesis = lp,
                            RightParenthesis = rp
                        };
                        list.Add(spec);
                    }
                }
            }
            Lookup_Criteria = list.ToArray();
        }



        private string _Lookup_ConstraintSourceFieldName;
        public string Lookup_ConstraintSourceFieldName
        {
            get { return _Lookup_ConstraintSourceFieldName; }
            set
            {
                _Lookup_ConstraintSourceFieldName = value;
                PropertyChange("Lookup_ConstraintSourceFieldName");
            }
        }

        private string _Lookup_ConstraintTargetFieldName;
        public string Lookup_ConstraintTargetFieldName
        {
            get { return _Lookup_ConstraintTargetFieldName; }
            set
            {
                _Lookup_ConstraintTargetFieldName = value;
                PropertyChange("Lookup_ConstraintTargetFieldName");
            }
        }

        private string _Lookup_ConstraintQueryType;
        public string Lookup_ConstraintQueryType
        {
            get { return _Lookup_ConstraintQueryType; }
            set
            {
                _Lookup_ConstraintQueryType = value;
                PropertyChange("Lookup_ConstraintQueryType");
            }
        }

        private string _Lookup_DisplayFieldName;
        public string Lookup_DisplayFieldName
        {
            get { return _Lookup_DisplayFieldName; }
            set
            {
                // A single "-" means none and is stored as "", so readers test for empty text
                // rather than the dash. Lookup_ValueFieldName below does the same.
                _Lookup_DisplayFieldName = value;
                // none
                if (!string.IsNullOrEmpty(_Lookup_DisplayFieldName) && _Lookup_DisplayFieldName == "-")
                {
                    _Lookup_DisplayFieldName = "";
                }
                PropertyChange("Lookup_DisplayFieldName");
            }
        }

        private string _Lookup_ValueFieldName;
        public string Lookup_ValueFieldName
        {
            get { return _Lookup_ValueFieldName; }
            set
            {
                _Lookup_ValueFieldName = value;
                // none
                if (!string.IsNullOrEmpty(_Lookup_ValueFieldName) && _Lookup_ValueFieldName == "-")
                {
                    _Lookup_ValueFieldName = "";
                }
                PropertyChange("Lookup_ValueFieldName");
            }
        }

        /// <summary>
        /// Source order is a non-empty ListProperty.Choices first, then the stored definition split
        /// on ';', and otherwise an empty array. Split keeps empty entries, so "A;;B" gives three
        /// items with an empty middle one.
        /// </summary>
        public string[] Lookup_StaticValues
        {
            get
            {
                if (ListProperty != null && ListProperty.Choices != null && ListProperty.Choices.Length > 0)
                {
                    return ListProperty.Choices;
                }

                if (!string.IsNullOrEmpty(_Lookup_StaticValuesDefinition))
                {
                    // A definition that starts with '=' yields no values at all, as the note below
                    // explains.
                    if (_Lookup_StaticValuesDefinition.StartsWith("="))
                    {
                        // particular grammar for managed metadata. 
                        // Ref to http://support.microsoft.com/kb/843356/en-us
                        // Solution : In the Library, select Document Set, and then click Library Settings. Click the name of the managed metadata column. 
                        // Click Edit. In Display Options or General Settings, locate the Allowed values entry. In the Allowed values entry, 
                        // select all the text, and then press BACKSPACE one time for each character. This deletes the invalid characters

                        return new string[0];
                    }
                    else
                    {
                        return _Lookup_StaticValuesDefinition.Split(";".ToCharArray());
                    }
                }
 
                return new string[0];
            }
        }

        /// <summary>
        /// Shared test used by both static-value members: true only when ListProperty has at least
        /// one choice.
        /// </summary>
        internal bool ChoicesFromListProperty
        {
            get
            {
                return ListProperty != null && ListProperty.Choices != null && ListProperty.Choices.Length > 0;
            }
        }

        private string _Lookup_StaticValuesDefinition;
        /// <summary>
        /// Static values will be retrieved from db. But when save to db, there is a problem. 
        /// Thus, store it to other field to re-call and save again to avoid messing it.
        /// </summary>
        public string Lookup_StaticValuesDefinition
        {
            get
            {
                // When the list field supplies choices, the getter rebuilds the definition from
                // them joined by ';' and ignores the stored text; choices A and B give "A;B". The
                // setter always writes the field and raises no PropertyChanged.
                if (ChoicesFromListProperty)
                {
                    /*
                     local list created from code should get from ListProperty
                     */
                    string rslt = "";
                    foreach (var item in ListProperty.Choices)
                    {
                        if (rslt != "") rslt += ";";
                        rslt += item;
                    }
                    return rslt;
                }
                else
                {
                    return _Lookup_StaticValuesDefinition;
                }
            }

            set
            {
                _Lookup_StaticValuesDefinition = value;
            }
        }

        private bool _Lookup_PreloadData = false;
        public bool Lookup_PreloadData
        {
            get { return _Lookup_PreloadData; }
            set
            {
                _Lookup_PreloadData = value;
                PropertyChange("Lookup_PreloadData");
            }
        }

        private bool _Lookup_AllowUserDefinedChoice = false;
        public bool Lookup_AllowUserDefinedChoice
        {
            get { return _Lookup_AllowUserDefinedChoice; }
            set
            {
                _Lookup_AllowUserDefinedChoice = value;
                PropertyChange("Lookup_AllowUserDefinedChoice");
            }
        }


        // DateTime Control Properties

        private bool _DateTime_ShowTimePortion = false;
        public bool DateTime_ShowTimePortion
        {
            get { return _DateTime_ShowTimePortion; }
            set
            {
                _DateTime_ShowTimePortion = value;
                PropertyChange("DateTime_ShowTimePortion");
            }
        }

        // People Control Properties

        private bool _People_AllowPeopleSelectionOnly = false;
        public bool People_AllowPeopleSelectionOnly
        {
            get { return _People_AllowPeopleSelectionOnly; }
            set
            {
                _People_AllowPeopleSelectionOnly = value;
                PropertyChange("People_AllowPeopleSelectionOnly");
            }
        }

        private string _People_SpecificGroupToSelectFrom;
        public string People_SpecificGroupToSelectFrom
        {
            get { return _People_SpecificGroupToSelectFrom; }
            set
            {
                _People_SpecificGroupToSelectFrom = value;
                PropertyChange("People_SpecificGroupToSelectFrom");
            }
        }

        private string _People_FieldToShow;
        public string People_FieldToShow
        {
            get { return _People_FieldToShow; }
            set
            {
                _People_FieldToShow = value;
                PropertyChange("People_FieldToShow");
            }
        }



        // Detail List
        private string _Detail_ListQueryName;
        public string Detail_ListQueryName
        {
            get { return _Detail_ListQueryName; }
            set
            {
                _Detail_ListQueryName = value;
                PropertyChange("Detail_ListQueryName");
            }
        }
        /// <summary>
        /// Matches names exactly and case-sensitively against the template's list queries, unlike
        /// GetLookupListQuery. ParentTemplate must be set whenever Detail_ListQueryName is
        /// non-empty.
        /// </summary>
        public ListQuery GetListQuery()
        {
            if (!string.IsNullOrEmpty(Detail_ListQueryName))
            {
                foreach (ListQuery qry in ParentTemplate.ListQueries)
                {
                    if (qry.Name == Detail_ListQueryName)
                    {
                        return qry;
                    }
                }
            }

            return null;
        }

        // Value_Manual
        private string _ValueChangeScript;
        public string ValueChangeScript
        {
            get { return _ValueChangeScript; }
            set
            {
                _ValueChangeScript = value;
                PropertyChange("ValueChangeScript");
            }
        }

        // Value_WebPost
        private string _Value_PostUrl;
        public string Value_PostUrl
        {
            get { return _Value_PostUrl; }
            set
            {
                _Value_PostUrl = value;
                PropertyChange("Value_PostUrl");
            }
        }

        // Value_WebService
        private string _Value_WebServiceName;
        public string Value_WebServiceName
        {
            get { return _Value_WebServiceName; }
            set
            {
                _Value_WebServiceName = value;
                PropertyChange("Value_WebServiceName");
            }
        }
        /// <summary>
        /// Does the same exact-name lookup over the template's web service calls; GetSQLQuery below
        /// does it over the SQL queries.
        /// </summary>
        public WebServiceCall GetWebServiceCall()
        {
            if (!string.IsNullOrEmpty(Value_WebServiceName))
            {
                foreach (WebServiceCall call in ParentTemplate.WebServiceCalls)
                {
                    if (call.Name == Value_WebServiceName)
                        return call;
                }
            }

            return null;
        }
        
        // Value_SQLQuery
        private string _Value_SQLQuery;
        public string Value_SQLQuery
        {
            get { return _Value_SQLQuery; }
            set
            {
                _Value_SQLQuery = value;
                PropertyChange("Value_SQLQuery");
            }
        }
        public SQLQuery GetSQLQuery()
        {
            if (!string.IsNullOrEmpty(Value_SQLQuery))
            {
                foreach (SQLQuery sql in ParentTemplate.SQLQueries)
                {
                    if (sql.Name == Value_SQLQuery)
                        return sql;
                }
            }

            return null;
        }

        // extra configuration: which field to be picked to assign value
        // return the first column if user doesn't select any.

        // sql & list: the field of result column
        private string _Value_SQLQueryField = "";
        /// <summary>
        /// These three field names default to "", which the load methods read as use the fallback
        /// column.
        /// </summary>
        public string Value_SQLQueryField
        {
            get { return _Value_SQLQueryField; }
            set { _Value_SQLQueryField = value; PropertyChange("Value_SQLQueryField"); }
        }

        private string _Value_ListQueryField = "";
        public string Value_ListQueryField
        {
            get { return _Value_ListQueryField; }
            set { _Value_ListQueryField = value; PropertyChange("Value_ListQueryField"); }
        }

        // list & web service: the field of result node
        private string _Value_WebServiceField = "";
        public string Value_WebServiceField
        {
            get { return _Value_WebServiceField; }
            set { _Value_WebServiceField = value; PropertyChange("Value_WebServiceField"); }
        }
        #endregion

        #region " Deprecated "

        /// <summary>
        /// Both properties return the rendered control cast to IInputControl, or null when there is
        /// none or it is another type. The styling and visibility helpers below go through
        /// IInputControl.
        /// </summary>
        public IInputControl IInputControl
        {
            get
            {
                if (_Control != null)
                {
                    return _Control as IInputControl;
                }
                else
                {
                    return null;
                }
            }
        }

        public IInputControl InputControl
        {
            get
            {
                if (_Control != null)
                {
                    return _Control as IInputControl;
                }
                else
                {
                    return null;
                }
            }
        }

        #endregion


        /// <summary>        
        /// Check whether value of enbled formula is depedad on change of a control in paramenter
        /// </summary>
        /// <param name="parameter">Could be a control name or a function,...</param>
        /// <returns></returns>
        public bool IsEnabledDepedentOn(string parameter)
        {
            // True when FormulaHelper.FormulaContainsParameter finds the parameter in
            // EnabledFormula; IsVisibilityDepedentOn does the same for VisibilityFormula.
            if (FormulaHelper.FormulaContainsParameter(EnabledFormula, parameter))
                return true;

            return false;
        }

        /// <summary>        
        /// Check whether value of visible formula is depedad on change of a control in paramenter
        /// </summary>
        /// <param name="parameter">Could be a control name or a function,...</param>
        /// <returns></returns>
        public bool IsVisibilityDepedentOn(string parameter)
        {
            if (FormulaHelper.FormulaContainsParameter(VisibilityFormula, parameter))
                return true;

            return false;
        }

        /// <summary>
        /// Reports whether any value source or lookup definition of this control refers to
        /// parameter. It checks them in turn and returns at the first hit.
        /// </summary>
        public bool IsDepedentOn(string parameter)
        {
            // Value_Calculation
            if (IsCalculated && FormulaHelper.FormulaContainsParameter(CalculationFormula, parameter))
            {
                // A calculation dependency always counts on new records; on existing records it
                // counts only when CalculateForNewItemsOnly is false.
                if (ParentTemplate.IsNewRecord || !CalculateForNewItemsOnly)
                {
                    return true;
                }
            }

            // Value_WebPost
            if (!string.IsNullOrEmpty(Value_PostUrl) && FormulaHelper.FormulaContainsParameter(Value_PostUrl, parameter))
                return true;

            // Lookups
            if (!string.IsNullOrEmpty(Lookup_ConstraintSourceFieldName))
            {
                // For a constrained lookup, parameter is treated as a control name. The dependency
                // holds when that control's TargetFieldName is the constraint source field.
                IFormControl control = ParentTemplate.GetControl(parameter);
                if (control != null && control.TargetFieldName == Lookup_ConstraintSourceFieldName)
                    return true;
            }

            // lookup criteria

            if (Lookup_Criteria != null && Lookup_Criteria.Length > 0)
            {
                foreach (var criteria in Lookup_Criteria)
                {
                    if (criteria.FieldValue != null && FormulaHelper.FormulaContainsParameter(criteria.FieldValue, parameter))
                        return true;
                }
            }

            // webservice
            var wsCall = GetWebServiceCall();
            // The value-source web service, SQL query and detail list query are checked before
            // their lookup counterparts, and each text is tested only when it is non-null.
            if (wsCall != null)
            {

                if (wsCall.XPathQuery != null && FormulaHelper.FormulaContainsParameter(wsCall.XPathQuery, parameter))
                    return true;

                if (wsCall.ParametersAsString != null && FormulaHelper.FormulaContainsParameter(wsCall.ParametersAsString, parameter))
                    return true;

                if (wsCall.XML != null && FormulaHelper.FormulaContainsParameter(wsCall.XML, parameter))
                    return true;
            }

            // sql lookup
            var sqlQuery = GetSQLQuery();
            if (sqlQuery != null)
            {
                foreach (var param in sqlQuery.Parameters)
                {
                    if (param.Value != null && FormulaHelper.FormulaContainsParameter(param.Value, parameter))
                        return true;
                }
            }

            // listquery
            var listQuery = GetListQuery();
            if (listQuery != null && listQuery.Criteria != null && listQuery.Criteria.Count > 0)
            {

                foreach (var criteria in listQuery.Criteria)
                {
                    if (criteria.FieldValue != null && FormulaHelper.FormulaContainsParameter(criteria.FieldValue, parameter))
                        return true;
                }
            }

            // listQuery is reused for the lookup list query once the detail query has been
            // checked.
            listQuery = GetLookupListQuery();
            if (listQuery != null && listQuery.Criteria != null && listQuery.Criteria.Count > 0)
            {
                foreach (var criteria in listQuery.Criteria)
                {
                    if (criteria.FieldValue != null && FormulaHelper.FormulaContainsParameter(criteria.FieldValue, parameter))
                        return true;
                }
            }

            // Sql Lookup
            var lookupSqlQuery = GetLookupSQLQuery();
            if (lookupSqlQuery != null && lookupSqlQuery.Parameters != null && lookupSqlQuery.Parameters.Count > 0)
            {
                foreach (var param in lookupSqlQuery.Parameters)
                {
                    if (param.Value != null && FormulaHelper.FormulaContainsParameter(param.Value, parameter))
                        return true;
                }
            }

            // webservice lookup
            wsCall = GetLookupWebService();
            if (wsCall != null)
            {
                if (wsCall.XPathQuery != null && FormulaHelper.FormulaContainsParameter(wsCall.XPathQuery, parameter))
                    return true;

                if (wsCall.ParametersAsString != null && FormulaHelper.FormulaContainsParameter(wsCall.ParametersAsString, parameter))
                    return true;

                if (wsCall.XML != null && FormulaHelper.FormulaContainsParameter(wsCall.XML, parameter))
                    return true;
            }

            // No formula, query or criterion mentions the parameter.
            return false;
        }

        public void SetBorderColor(string color)
        {
            if (IInputControl == null)
                return;

            // The colour name is converted by Utils.GetColor with Colors.Transparent also passed
            // in. Like the other styling helpers, this does nothing without an IInputControl.
            Color bgColor = PowerForms.Lib.Utils.GetColor(color, Colors.Transparent);
            IInputControl.SetBorder(new SolidColorBrush(bgColor));
        }

        public void SetBorderThickness(int thickness)
        {
            if (IInputControl == null)
                return;

            IInputControl.SetBorderThickness(new Thickness(thickness));
        }

        public void SetBackColor(string color)
        {
            if (IInputControl == null)
                return;

            Color bgColor = PowerForms.Lib.Utils.GetColor(color, Colors.Transparent);
            IInputControl.SetBackground(new SolidColorBrush(bgColor));
        }

        public void SetForeColor(string color)
        {
            if (IInputControl == null)
                return;
            
            Color bgColor = PowerForms.Lib.Utils.GetColor(color, Colors.Transparent);
            IInputControl.SetForeground(new SolidColorBrush(bgColor));
        }

        /// <summary>
        /// Maps the flag to Bold or Normal weight rather than toggling the current weight.
        /// </summary>
        public void SetFontBold(bool bold)
        {
            if (IInputControl == null)
                return;

            if (bold)
            {
                IInputControl.SetFontWeight(FontWeights.Bold);
            }
            else
            {
                IInputControl.SetFontWeight(FontWeights.Normal);
            }
        }

        public void SetFontItalics(bool italics)
        {
            if (IInputControl == null)
                return;

            IInputControl.SetFontItalics(italics);
        }

        /// <summary>
        /// These helpers read the raw value from GetValue and hand it to Utils to pull out lookup
        /// ids or names. The overloads without a separator use ';'.
        /// </summary>
        public string GetValue_Value()
        {
            return Utils.GetIdFromLookupValue(GetValue());
        }

        public string GetValue_Name()
        {
            return Utils.GetNameFromLookupValue(GetValue());
        }

        public string GetValues()
        {
            return GetValues(";");
        }

        public string GetValues(string Seperator)
        {
            return Utils.GetLookupValues(GetValue(), Seperator);
        }

        public string GetNames()
        {
            return GetNames(";");
        }

        public string GetNames(string Seperator)
        {
            return Utils.GetLookupNames(GetValue(), Seperator);
        }

        public void SetEnable(bool enable)
        {
            if (IInputControl == null)
                return;

            IInputControl.SetEnable(enable);
        }
        public void SetVisible(bool visible)
        {
            if (IInputControl == null)
                return;

            IInputControl.SetVisible(visible);
        }

        /// <summary>
        /// Without an input control this reports false, the same as a hidden control.
        /// </summary>
        public bool GetVisible()
        {
            if (IInputControl == null)
                return false;

            return IInputControl.GetVisible();
        }

        public void SetReadOnly(bool readOnly)
        {
            if (IInputControl == null)
                return;

            IInputControl.SetReadOnly(readOnly);
        }

        /// <summary>
        /// Asks the template to reload by this control's current Name; nothing happens without a
        /// template.
        /// </summary>
        public void ReloadValue()
        {
            if (ParentTemplate != null)
                ParentTemplate.ReloadValue(Name);
        }

        /// <summary>
        /// Width and height are set on the rendered Control only, not on the stored Width and
        /// Height settings. The Clear variants set NaN, which lets layout size the control
        /// automatically.
        /// </summary>
        public void SetWidth(int width)
        {
            var controlValue = this.InputControl as Control;
            if (controlValue == null)
                return;

            controlValue.Width = width;
        }

        public void ClearWidth()
        {
            var controlValue = this.InputControl as Control;
            if (controlValue == null)
                return;

            controlValue.Width = double.NaN;
        }
        public void SetHeight(int height)
        {
            var controlValue = this.InputControl as Control;
            if (controlValue == null)
                return;

            controlValue.Height = height;
        }

        public void ClearHeight()
        {
            var controlValue = this.InputControl as Control;
            if (controlValue == null)
                return;

            controlValue.Height = double.NaN;
        }

        #region " INotifyPropertyChanged "

        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Raises PropertyChanged synchronously for the given name; each notifying setter passes
        /// its own property name.
        /// </summary>
        private void PropertyChange(string propName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propName));
        }

        #endregion
    }
}
