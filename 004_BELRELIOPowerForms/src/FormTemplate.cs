/*
 * Holds a form's definition (layout and appearance settings, data sources, tabs, sections and
 * controls) and acts as the hub those controls report back to at runtime. AddControlChangedHandler
 * hooks each control currently in Controls to this template. After that, a value change runs
 * CalculateFields, then EnableOrDisableFields, then ShowOrHideFields, which reload, clear or
 * re-evaluate the controls that depend on the changed one. FixFormula puts current control values
 * into {Name}-style tokens and is used both for search criteria and for SQL query parameters. Each
 * record, query and web service helper creates a loader, attaches the caller's callback to its
 * completion event and then starts the request, so results arrive asynchronously.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib;
using WSData = BELRELIO.PowerForms.Lib.WSData;
using System.Windows.Browser;

namespace BELRELIO.PowerForms
{
    public class FormTemplate : IFormTemplate
    {
        // from parent form
        internal DynamicForm ParentForm;
        /// <summary>
        /// Created on the first read of Functions and reused for the rest of the template's
        /// lifetime.
        /// </summary>
        private EvalHelperFunctions _Functions;

        private string _UID = "";
        public string UID
        {
            get
            {
                // Generated on the first read and then kept, so the value stays the same for this
                // instance. It is a new Guid with its dashes removed, giving 32 hex characters.
                // Only this getter assigns the field.
                if (string.IsNullOrEmpty(_UID))
                {
                    _UID = Guid.NewGuid().ToString().Replace("-", "");
                }

                return _UID;
            }
        }

        public bool ViewMode { get; internal set; }
        public bool IsNewRecord { get; set; }

        public WSData.List MossList { get; set; }
        public string CustomizationId { get; set; }

        public string Condition { get; set; }
        public string Metadata { get; set; }
        public string ContentType { get; set; }

        public string GetUrl(string url)
        {
            if (string.IsNullOrEmpty(url)) return ""; // no url is passed

            // The token check ignores case under the US culture, so "{URL}" also resolves to the
            // list's URL. Any other non-empty string is returned exactly as given.
            if (url.ToLower(Localizer.CI_US) != "{url}") return url;
            // When the token is given but no list is loaded, the result is an empty string rather
            // than the token itself.
            if (MossList == null) return "";

            return MossList.Url;
        }

        public EvalHelperFunctions Functions
        {
            get
            {
                if (_Functions == null)
                {
                    // Built with a null first argument and this template; CurrentUser, GetListId,
                    // GetListName and GetListUrl all go through this instance.
                    _Functions = new EvalHelperFunctions(null, this);
                }
                return _Functions;
            }
        }

        public bool Loaded { get; internal set; }

        public void SetFormLoaded()
        {
            // Loaded only ever moves from false to true here, so repeated calls change nothing.
            // CalculateFields reads Loaded to decide whether dependent lookups should drop their
            // current value.
            if (!Loaded)
            {
                Loaded = true;
            }
        }

        public event EventHandler BusyChanged;
        public bool IsBusy()
        {
            // Returns true as soon as any one control reports busy; an empty Controls list gives
            // false.
            foreach (FormControl c in Controls)
            {
                if (c.IsBusy)
                {
                    return true;
                }
            }

            return false;
        }

        // file definition
        private int _XmlVersion = 1;
        public int XmlVersion { get { return _XmlVersion; } set { _XmlVersion = value; } }

        private List<WebServiceCall> _WebServiceCalls;
        public List<WebServiceCall> WebServiceCalls
        {
            get
            {
                // Like the other collection getters in this class, it creates the list on first
                // read. The getter never returns null, so callers can add to it without a null
                // check.
                if (_WebServiceCalls == null) _WebServiceCalls = new List<WebServiceCall>();
                return _WebServiceCalls;
            }
        }

        private List<SQLQuery> _SQLQueries;
        public List<SQLQuery> SQLQueries
        {
            get
            {
                if (_SQLQueries == null) _SQLQueries = new List<SQLQuery>();
                return _SQLQueries;
            }
        }

        private List<ListQuery> _ListQueries;
        public List<ListQuery> ListQueries
        {
            get
            {
                if (_ListQueries == null) _ListQueries = new List<ListQuery>();
                return _ListQueries;
            }
        }

        private List<FormSection> _Sections;
        public List<FormSection> Sections
        {
            get
            {
                if (_Sections == null) _Sections = new List<FormSection>();
                return _Sections;
            }
        }

        private List<FormTab> _Tabs;
        public List<FormTab> Tabs
        {
            get
            {
                if (_Tabs == null) _Tabs = new List<FormTab>();
                return _Tabs;
            }
        }

        private string _HAlign = "Center";
        public string HAlign
        {
            get { return _HAlign; }
            set { _HAlign = value; }
        }

        public string Header { get; set; }
        public string ListTitle { get; set; }

        private int _Height = 450;
        public int Height
        {
            get { return _Height; }
            set { _Height = value; }
        }

        private int _Width = 500;
        public int Width
        {
            get { return _Width; }
            set { _Width = value; }
        }

        private string _Culture = string.Empty;
        public string Culture
        {
            get { return _Culture; }
            set { _Culture = value; }
        }

        private string _Calendar = string.Empty;
        public string Calendar
        {
            get { return _Calendar; }
            set { _Calendar = value; }
        }

        private bool _RTL = false;
        public bool RTL
        {
            get { return _RTL; }
            set { _RTL = value; }
        }

        private string _ShowProgressForm = "Always";
        public string ShowProgressForm
        {
            get { return _ShowProgressForm; }
            set { _ShowProgressForm = value; }
        }

        private string _TabAnimation = "FadeIn";
        public string TabAnimation
        {
            get { return _TabAnimation; }
            set { _TabAnimation = value; }
        }

        private string _ToolbarPosition = "Top";
        public string ToolbarPosition
        {
            get { return _ToolbarPosition; }
            set { _ToolbarPosition = value; }
        }

        private bool _ShowHeader = false;
        public bool ShowHeader
        {
            get { return _ShowHeader; }
            set { _ShowHeader = value; }
        }

        private bool _ShowToolbar = true;
        public bool ShowToolbar
        {
            get { return _ShowToolbar; }
            set { _ShowToolbar = value; }
        }

        private bool _ShowPrint = false;
        public bool ShowPrint
        {
            get { return _ShowPrint; }
            set { _ShowPrint = value; }
        }

        private bool _ShowAlertMe = false;
        public bool ShowAlertMe
        {
            get { return _ShowAlertMe; }
            set { _ShowAlertMe = value; }
        }

        private bool _AllowNew = true;
        public bool AllowNew
        {
            get { return _AllowNew; }
            set { _AllowNew = value; }
        }

        private bool _AllowDelete = true;
        public bool AllowDelete
        {
            get { return _AllowDelete; }
            set { _AllowDelete = value; }
        }

        private bool _ShowSaveButton = true;
        public bool ShowSaveButton
        {
            get { return _ShowSaveButton; }
            set { _ShowSaveButton = value; }
        }

        private bool _ShowUserLoginName = false;
        public bool ShowUserLoginName
        {
            get { return _ShowUserLoginName; }
            set { _ShowUserLoginName = value; }
        }

        private bool _ShowSaveAndExitButton = true;
        public bool ShowSaveAndExitButton
        {
            get { return _ShowSaveAndExitButton; }
            set { _ShowSaveAndExitButton = value; }
        }

        private bool _ShowCancelButton = true;
        public bool ShowCancelButton
        {
            get { return _ShowCancelButton; }
            set { _ShowCancelButton = value; }
        }

        private bool _ShowAttachments = true;
        public bool ShowAttachments
        {
            get { return _ShowAttachments; }
            set { _ShowAttachments = value; }
        }

        private bool _ToolbarImageOnly = false;
        public bool ToolbarImageOnly
        {
            get { return _ToolbarImageOnly; }
            set { _ToolbarImageOnly = value; }
        }

        private bool _ToolbarTooltips = false;
        public bool ToolbarTooltips
        {
            get { return _ToolbarTooltips; }
            set { _ToolbarTooltips = value; }
        }

        private bool _SaveLocalizations = true;
        public bool SaveLocalizations
        {
            get { return _SaveLocalizations; }
            set { _SaveLocalizations = value; }
        }

        private string _LocalizationsUrl = string.Empty;
        public string LocalizationsUrl
        {
            get { return _LocalizationsUrl; }
            set { _LocalizationsUrl = value; }
        }

        private bool _MarkRequiredFields = false;
        public bool MarkRequiredFields
        {
            get { return _MarkRequiredFields; }
            set { _MarkRequiredFields = value; }
        }

        private string _FormBackColor = "white";
        public string FormBackColor
        {
            get { return _FormBackColor; }
            set { _FormBackColor = value; }
        }

        private string _RequiredFieldBorderColor = "blue";
        public string RequiredFieldBorderColor
        {
            get { return _RequiredFieldBorderColor; }
            set { _RequiredFieldBorderColor = value; }
        }

        private string _HeaderStartColor = "White";
        public string HeaderStartColor
        {
            get { return _HeaderStartColor; }
            set { _HeaderStartColor = value; }
        }

        private string _HeaderEndColor = "White";
        public string HeaderEndColor
        {
            get { return _HeaderEndColor; }
            set { _HeaderEndColor = value; }
        }

        private string _ToolbarStartColor = "White";
        public string ToolbarStartColor
        {
            get { return _ToolbarStartColor; }
            set { _ToolbarStartColor = value; }
        }

        private string _ToolbarEndColor = "White";
        public string ToolbarEndColor
        {
            get { return _ToolbarEndColor; }
            set { _ToolbarEndColor = value; }
        }

        private string _HeaderForeColor = "Black";
        public string HeaderForeColor
        {
            get { return _HeaderForeColor; }
            set { _HeaderForeColor = value; }
        }

        private string _ColumnWidths = null;
        public string ColumnWidths
        {
            get { return _ColumnWidths; }
            set { _ColumnWidths = value; }
        }

        private string _TabHeaders = null;
        public string TabHeaders
        {
            get { return _TabHeaders; }
            set { _TabHeaders = value; }
        }

        private string _ValidateScript;
        public string ValidateScript
        {
            get { return _ValidateScript; }
            set { _ValidateScript = value; }
        }

        private bool _AsyncValidation = false;
        public bool AsyncValidation
        {
            get { return _AsyncValidation; }
            set { _AsyncValidation = value; }
        }

        private bool _AsyncLoadCompleted = false;
        public bool AsyncLoadCompleted
        {
            get { return _AsyncLoadCompleted; }
            set { _AsyncLoadCompleted = value; }
        }

        private string _LoadCompletedScript;
        public string LoadCompletedScript
        {
            get { return _LoadCompletedScript; }
            set { _LoadCompletedScript = value; }
        }

        private bool _AsyncSaveCompleted = false;
        public bool AsyncSaveCompleted
        {
            get { return _AsyncSaveCompleted; }
            set { _AsyncSaveCompleted = value; }
        }

        private string _SaveCompletedScript;
        public string SaveCompletedScript
        {
            get { return _SaveCompletedScript; }
            set { _SaveCompletedScript = value; }
        }

        private bool _AsyncDeleteCompleted = false;
        public bool AsyncDeleteCompleted
        {
            get { return _AsyncDeleteCompleted; }
            set { _AsyncDeleteCompleted = value; }
        }

        private string _DeleteCompletedScript;
        public string DeleteCompletedScript
        {
            get { return _DeleteCompletedScript; }
            set { _DeleteCompletedScript = value; }
        }

        private string _CancelScript;
        public string CancelScript
        {
            get { return _CancelScript; }
            set { _CancelScript = value; }
        }

        private string _FormDesignLoadedScript;
        public string FormDesignLoadedScript
        {
            get { return _FormDesignLoadedScript; }
            set { _FormDesignLoadedScript = value; }
        }

        private List<FieldValue> _Icons = null;
        public List<FieldValue> Icons
        {
            get
            {
                if (_Icons == null) _Icons = new List<FieldValue>();
                return _Icons;
            }
        }

        private List<FieldValue> _Translations = null;
        public List<FieldValue> Translations
        {
            get
            {
                if (_Translations == null) _Translations = new List<FieldValue>();
                return _Translations;
            }
        }

        private double _FontSize;
        public double FontSize
        {
            get { return _FontSize; }
            set { _FontSize = value; }
        }

        private string _FontFamily = "";
        public string FontFamily
        {
            get { return _FontFamily; }
            set { _FontFamily = value; }
        }

        private List<FormControl> _Controls;
        public List<FormControl> Controls
        {
            get
            {
                if (_Controls == null) _Controls = new List<FormControl>();
                return _Controls;
            }
        }

        public List<IFormControl> IControls
        {
            get
            {
                // A new list is built on every read and holds the same control objects. Adding to
                // or removing from it leaves Controls unchanged.
                List<IFormControl> li = new List<IFormControl>();
                foreach (FormControl fc in Controls)
                {
                    li.Add(fc as IFormControl);
                }

                return li;
            }
        }

        private string _HelpPage;
        public string HelpPage
        {
            get { return _HelpPage; }
            set { _HelpPage = value; }
        }

        private string _PrintControls = "";
        public string PrintControls
        {
            get { return _PrintControls; }
            set { _PrintControls = value; }
        }

        private string _PrintHeaders = "";
        public string PrintHeaders
        {
            get { return _PrintHeaders; }
            set { _PrintHeaders = value; }
        }

        private string _PrintTemplate = "";
        public string PrintTemplate
        {
            get { return _PrintTemplate; }
            set { _PrintTemplate = value; }
        }

        private string _PrintCaption = "";
        public string PrintCaption
        {
            get { return _PrintCaption; }
            set { _PrintCaption = value; }
        }

        public string Includes { get; set; }

        public string PFVersion { get; set; }

        private Localizer _Localizer;
        public Localizer Localizer
        {
            get
            {
                // The Localizer is created once, but every read re-applies all of Translations to
                // it. Entries added after the first read therefore take effect on the next access,
                // and each read costs one SetTranslation call per translation.
                if (_Localizer == null) _Localizer = new Localizer();
                foreach (FieldValue fv in Translations)
                {
                    _Localizer.SetTranslation(fv.Name, fv.Value);
                }
                return _Localizer;
            }
        }

        //======================================================================

        public List<FormControl> GetVisibleControls()
        {
            // Keeps the order of Controls, so after SortControlsByPosition the result follows
            // ControlComparer's order.
            List<FormControl> li = new List<FormControl>();
            for (int i = 0; i < Controls.Count; i++)
            {
                if (!Controls[i].IsHidden)
                {
                    li.Add(Controls[i]);
                }
            }
            return li;
        }

        public List<FormControl> GetVisibleControlsForTab(int tab)
        {
            List<FormControl> li = new List<FormControl>();
            for (int i = 0; i < Controls.Count; i++)
            {
                // Both conditions must hold: a hidden control is left out even when it sits on the
                // requested tab.
                if (!Controls[i].IsHidden
                    && Controls[i].Tab == tab)
                {
                    li.Add(Controls[i]);
                }
            }
            return li;
        }

        public FormTab GetTabById(string tabId)
        {
            foreach (FormTab ft in Tabs)
            {
                // Compared case-insensitively under the US culture. The first matching tab wins,
                // and null means no match.
                if (ft.ID.ToLower(Localizer.CI_US) == tabId.ToLower(Localizer.CI_US))
                {
                    return ft;
                }
            }
            return null;
        }

        public FormSection GetSectionById(string sectionId)
        {
            foreach (FormSection fs in Sections)
            {
                // Uses the same case-insensitive, first-match rule as GetTabById.
                if (fs.ID.ToLower(Localizer.CI_US) == sectionId.ToLower(Localizer.CI_US))
                {
                    return fs;
                }
            }
            return null;
        }


        public int GetMaxColsForTab(int tab)
        {
            int maxColumn = 0;
            foreach (FormControl c in Controls)
            {
                int colspan = c.GridColumnSpan;
                // A span of 0 is counted as 1, so the control still occupies its own column.
                if (colspan == 0) colspan = 1;

                // The result is the highest column index reached by any visible control on the
                // tab, not a count of columns. For example, a control at GridColumn 2 with span 3
                // covers columns 2 to 4 and gives 4. When the tab has no visible controls, the
                // result stays 0.
                if (!c.IsHidden && c.Tab == tab
                    && (c.GridColumn + colspan - 1) > maxColumn)
                {
                    maxColumn = c.GridColumn + colspan - 1;
                }
            }

            return maxColumn;
        }

        public void PerformCalculations()
        {
        }

        public void CheckEnabledFormulas()
        {
            foreach (FormControl c in Controls)
            {
                EnableOrDisableField(c);
            }
        }

        public void CheckVisibilityFormulas()
        {
            foreach (FormControl c in Controls)
            {
                // Controls whose visibility was set by hand are skipped, so a formula does not
                // override that state.
                if (!c.ManualVisibleState)
                {
                    ShowOrHideField(c);
                }
            }
        }

        /// <summary>
        /// Called any time any control changes on the form
        /// </summary>
        public void EnableOrDisableFields(object sender)
        {
            string chName = "";
            string chTargetFieldName = "";

            // Only a FormControl sender supplies a name to match. Any other sender, or a control
            // whose Name is empty, leaves every field untouched.
            if (sender is FormControl)
            {
                chName = (sender as FormControl).Name;
                chTargetFieldName = chName;
            }

            if (!string.IsNullOrEmpty(chName))
            {
                foreach (FormControl c in Controls)
                {
                    // Only controls that have an enabled formula depending on the changed control
                    // are re-evaluated, not the whole form.
                    if (!string.IsNullOrEmpty(c.EnabledFormula) && c.IsEnabledDepedentOn(chTargetFieldName))
                    {
                        EnableOrDisableField(c);
                    }
                }
            }
        }

        private void EnableOrDisableField(FormControl c)
        {
        }

        /// <summary>
        /// Called any time any control changes on the form
        /// </summary>
        public void ShowOrHideFields(object sender)
        {
            string chName = "";
            string chTargetFieldName = "";

            // Filters the same way as EnableOrDisableFields, but checks the visibility formula and
            // its dependencies instead.
            if (sender is FormControl)
            {
                chName = (sender as FormControl).Name;
                chTargetFieldName = chName;
            }

            if (!string.IsNullOrEmpty(chName))
            {
                foreach (FormControl c in Controls)
                {
                    if (!string.IsNullOrEmpty(c.VisibilityFormula) && c.IsVisibilityDepedentOn(chTargetFieldName))
                    {
                        ShowOrHideField(c);
                    }
                }
            }
        }

        private void ShowOrHideField(FormControl c)
        {
        }

        /// <summary>
        /// Called any time any control changes on the form
        /// </summary>
        public void CalculateFields(object sender)
        {
            string chName = "";
            string chTargetFieldName = "";

            // Both locals end up holding the same name. chName feeds the static datasource check,
            // and chTargetFieldName feeds the dependency checks.
            if (sender is FormControl)
            {
                chName = (sender as FormControl).Name;
                chTargetFieldName = chName;
            }

            if (!string.IsNullOrEmpty(chName))
            {
                foreach (FormControl c in Controls)
                {
                    // Controls without an input control, and action controls, are skipped
                    // entirely. This includes the static datasource check at the end of this
                    // block, so their lookups are never marked dirty here.
                    if (c.IInputControl != null && !c.IInputControl.IsActionControl)
                    {
                        // If another control changed its value, and this control is dependent on the changes, recalculate this
                        if (c.IsDepedentOn(chTargetFieldName) && c != sender)
                        {
                            // Dirty - This is for runnable things
                            // (lookup, web service, sql queries) that are not evaluated by the normal cycle
                            c.IsDirty = true;

                            // The value is cleared before the reloads below. This stops a control
                            // fed by a list, web service or SQL query from keeping a value derived
                            // from the old input while new data is requested.
                            if (c.GetListQuery() != null || c.GetWebServiceCall() != null || c.GetSQLQuery() != null)
                            {
                                // Data has not been not loaded, so the valueis irrelevant at this point
                                c.SetValue(null);
                            }
                            // Controls with a lookup list query, lookup SQL query or lookup web
                            // service get their choices reloaded for the new input.
                            if (c.GetLookupListQuery() != null || c.GetLookupSQLQuery() != null || c.GetLookupWebService() != null)
                            {
                                c.LoadLookupData();
                            }

                            // Do this to load up the parameters
                            c.LoadWebPost();

                            // Load up the rest
                            if (c.GetListQuery() != null)
                            {
                                // Each source the control has is started in turn; a control with
                                // several sources starts each one.
                                c.LoadListQuery();
                            }
                            if (c.GetWebServiceCall() != null)
                            {
                                c.LoadWebService();
                            }
                            if (c.GetSQLQuery() != null)
                            {
                                c.LoadSQLQuery();
                            }
                            // end

                            string constraintTargetFieldName = "";
                            string constraintValue = "";
                            // Controls bound to a lookup list reload their choices, filtered by a
                            // constraint when a target field is configured.
                            if (!string.IsNullOrEmpty(c.Lookup_ListId))
                            {
                                // The Loaded check keeps values filled in during the initial load;
                                // only later changes clear an auto-complete box.
                                if (Loaded && c.ControlType == "AutoCompleteTextBox")
                                {
                                    c.SetValue(null);
                                }

                                constraintTargetFieldName = "";
                                constraintValue = "";

                                if (!string.IsNullOrEmpty(c.Lookup_ConstraintTargetFieldName))
                                {
                                    constraintTargetFieldName = c.Lookup_ConstraintTargetFieldName;
                                }

                                if (!string.IsNullOrEmpty(c.Lookup_ConstraintSourceFieldName)
                                    && (sender is FormControl))
                                {
                                    FormControl fc = sender as FormControl;
                                    // The constraint value comes from the control that changed,
                                    // converted by Utils.GetIdFromLookupValue.
                                    // Lookup_ConstraintSourceFieldName is only checked for being
                                    // set; it is not compared with the sender's name.
                                    constraintValue = Utils.GetIdFromLookupValue(fc.GetValue());
                                }

                                // With no constraint target field the load is unfiltered, even if
                                // a constraint value was found above.
                                if (string.IsNullOrEmpty(constraintTargetFieldName))
                                {
                                    c.LoadLookupData();
                                }
                                else
                                {
                                    c.LoadLookupData(constraintTargetFieldName, constraintValue);
                                }

                                // Once the form has loaded, the old selection is dropped because
                                // it may not be among the newly loaded choices. During the first
                                // load it is kept.
                                if (Loaded)
                                {
                                    c.SetValue(null);
                                }
                            }
                        }

                        // if this is not the control being changed and it has a static datasource that depends on this one
                        // then reset its static value dependencies
                        if (c != sender
                            && !string.IsNullOrEmpty(c.Lookup_StaticValuesDefinition)
                            && c.Lookup_StaticValuesDefinition.StartsWith("=")
                            && FormulaHelper.FormulaContainsParameter(c.Lookup_StaticValuesDefinition, chName))
                        {
                            // we need to re-load the lookup
                            c.IsDatasourceDirty = true;
                        }
                    }
                }
            }


            // Runs once per call, after the loop, even when the sender was not a FormControl and
            // nothing above ran.
            PerformCalculations();
        }

        public void AddControlChangedHandler()
        {
            foreach (FormControl c in Controls)
            {
                // Removing each handler before adding it keeps exactly one subscription per
                // control, so calling this again after new controls are added does not make any
                // handler fire twice. Only controls in Controls at the time of the call are wired.
                c.ValueChanged -= new EventHandler(ControlValueChanged);
                c.ValueChanged += new EventHandler(ControlValueChanged);

                c.BusyChanged -= new EventHandler(ControlBusyChanged);
                c.BusyChanged += new EventHandler(ControlBusyChanged);
            }
        }

        void ControlValueChanged(object s, EventArgs e)
        {
            // The order matters: values are recalculated and dependent sources reloaded first, and
            // enabled state and visibility are then re-evaluated against those values.
            CalculateFields(s);
            EnableOrDisableFields(s);
            ShowOrHideFields(s);
        }

        void ControlBusyChanged(object s, EventArgs e)
        {
            if (BusyChanged != null)
            {
                // The event is raised later through the UI dispatcher, so subscribers can work
                // with UI elements. The sender is the template and the arguments are null, so
                // listeners cannot tell which control changed.
                Deployment.Current.Dispatcher.BeginInvoke(delegate { BusyChanged(this, null); });
            }
        }


        public SearchSpec[] FixCriteria(SearchSpec[] specs)
        {
            List<SearchSpec> li = new List<SearchSpec>();
            // Null or empty input gives an empty array, never null.
            if (specs != null && specs.Length > 0)
            {
                foreach (SearchSpec ss in specs)
                {
                    // Each spec is cloned so the caller's criteria keep their tokens and can be
                    // fixed again later with newer values.
                    SearchSpec z = ss.Clone();
                    if (!string.IsNullOrEmpty(z.FieldValue))
                    {
                        z.FieldValue = FixFormula(z.FieldValue);
                    }
                    li.Add(z);
                }
            }

            return li.ToArray();
        }

        public string FixFormula(string formula)
        {
            // A null or empty formula gives an empty string.
            if (string.IsNullOrEmpty(formula)) return "";
            foreach (FormControl fc in Controls)
            {
                string substV = "{" + fc.Name + "}";
                string substValue = "{value:" + fc.Name + "}";
                string substName = "{name:" + fc.Name + "}";
                if (!string.IsNullOrEmpty(fc.Name))
                {
                    // For each named control, in Controls order, three token forms are replaced.
                    // {value:Name} gets the id part of the value via Utils.GetIdFromLookupValue,
                    // {name:Name} gets the name part via Utils.GetNameFromLookupValue, and {Name}
                    // gets the raw value. Token matching is case-sensitive. For example, with Qty
                    // holding "5", "Amount gt {Qty}" becomes "Amount gt 5". Text inserted for one
                    // control can be replaced again by a later control if it contains that
                    // control's token.
                    string value = fc.GetValue();
                    if (formula.Contains(substValue))
                    {
                        formula = formula.Replace(substValue, Utils.GetIdFromLookupValue(value));
                    }
                    if (formula.Contains(substName))
                    {
                        formula = formula.Replace(substName, Utils.GetNameFromLookupValue(value));
                    }
                    if (formula.Contains(substV))
                    {
                        // If GetValue returns null, string.Replace treats it as empty and the
                        // token is simply removed.
                        formula = formula.Replace(substV, value);
                    }
                }
            }
            return formula;
        }

        /// <summary>
        /// Only returns list fields, outer joins etc will not be returned
        /// </summary>
        public string[] GetFieldNames()
        {
            // Names come only from the loaded list's Fields; with no list or no fields, the result
            // is an empty array.
            if (MossList == null || MossList.Fields == null)
            {
                return new string[0];
            }

            List<string> lst = new List<string>();

            foreach (WSData.Field f in MossList.Fields)
            {
                lst.Add(f.Name);
            }

            return lst.ToArray();
        }

        public IFormControl GetControl(string name)
        {
            foreach (FormControl c in Controls)
            {
                // Returns the first control whose Name equals name exactly, case included, or null
                // when none matches.
                IFormControl z = (IFormControl)c;

                if (z.Name == name)
                {
                    return z;
                }
            }
            return null;
        }

        public FormControl GetControlByTargetFieldName(string fieldname)
        {
            foreach (FormControl c in Controls)
            {
                // Controls without a TargetFieldName never match, so a null or empty fieldname
                // gives null. The comparison is case-sensitive, unlike GetListField.
                if (!string.IsNullOrEmpty(c.TargetFieldName) && c.TargetFieldName == fieldname)
                {
                    return c;
                }
            }
            return null;
        }

        public List<ListField> GetListFields()
        {
            List<ListField> li = new List<ListField>();
            // Returns an empty list when no list is loaded.
            if (MossList != null)
            {
                foreach (WSData.Field f in MossList.Fields)
                {
                    ListField lf = new ListField()
                    {
                        FieldName = f.Name, // internal name in sharepoint
                        DisplayName = f.DisplayName, // as displayed in the form designer
                        Type = f.Type // data type
                    };
                    li.Add(lf);
                }
            }

            return li;
        }

        public ListField GetListField(string name)
        {
            foreach (WSData.Field f in MossList.Fields)
            {
                // Matched case-insensitively. A new ListField is built on each call, so changing
                // it does not affect the list definition.
                if (f.Name.ToLower(Localizer.CI_US) == name.ToLower(Localizer.CI_US))
                {
                    return new ListField()
                           {
                               FieldName = f.Name, // internal name in sharepoint
                               DisplayName = f.DisplayName, // as displayed in the form designer
                               Type = f.Type // data type
                           };
                }
            }

            return null;
        }

        public void ChangePositionOfControl(FormControl c, FormSection targetSection, int targetRow, int TargetCol, int targetColspan, int targetRowSpan)
        {
            // Remove from previous section

            if (c.ParentSection != null)
            {
                // Removal comes first, so moving a control within the same section does not leave
                // it listed twice; it then ends up last in that section's list.
                c.ParentSection.Controls.Remove(c);
            }

            // Set new position
            c.ParentTemplate = this;
            c.ParentTab = targetSection.ParentTab;
            c.ParentSection = targetSection;
            if (c.ParentSection != null)
            {
                c.SectionId = targetSection.ID;
            }
            c.GridRow = targetRow;
            c.GridColumn = TargetCol;
            c.GridColumnSpan = targetColspan;
            c.GridRowSpan = targetRowSpan;
            // Placing a control makes it visible, whatever its previous state.
            c.IsHidden = false;

            // The control is added to the template-wide list only if it is absent, so this path
            // never puts the same control into Controls twice.
            if (!Controls.Contains(c))
            {
                Controls.Add(c);
            }

            c.ParentSection.Controls.Add(c);
        }

        public IInputControl GetInputControl(string name)
        {
            IFormControl c = GetControl(name);
            // Returns null when no control has that name, or when the control has no input
            // control.
            if (c != null) return c.IInputControl;
            return null;
        }

        public UserInfo CurrentUser { get { return Functions.CurrentUser(); } }

        public string GetListId() { return Functions.ListId(); }
        public string GetListName() { return Functions.ListName(); }
        public string GetListUrl() { return Functions.ListUrl(); }
        public string GetTabHeader(int tab)
        {
            // TabHeaders is a semicolon-separated list indexed by tab number. For example, with
            // "General;Details", tab 1 gives "Details" and tab 2 gives "". A null TabHeaders is
            // treated as empty, which splits into one empty entry, so tab 0 gives "".
            string[] s = (TabHeaders ?? "").Split(";".ToCharArray());
            if (s != null && tab < s.Length) return s[tab];
            return "";
        }

        public void SortControlsByPosition()
        {
            // The ordering comes from ControlComparer. List.Sort is not stable, so controls the
            // comparer rates as equal may swap places.
            Controls.Sort(
                new ControlComparer()
                );
        }

        //=====================================================

        public object ExecuteJavascript(string script)
        {
            // Evaluates the script in the hosting browser window through the HTML bridge and
            // returns whatever Eval returns.
            return HtmlPage.Window.Eval(script);
        }

        public void SaveRecord(string url, string listName, IEnumerable data)
        {
            SaveRecord(url, listName, data, null);
        }

        public void SaveRecord(string url, string listName, IEnumerable data, Action<object> callback)
        {
            GenericListItem li = new GenericListItem();
            List<object> l = new List<object>();

            foreach (object o in data)
            {
                l.Add(o);
            }

            // Items are read as alternating field name and value, and an odd trailing item has no
            // value so it is dropped. For example, ["Title","A","Qty"] saves only Title = "A".
            if (l.Count % 2 != 0 && l.Count > 0)
            {
                l.RemoveAt(l.Count - 1);
            }

            for (int i = 0; i < l.Count; i += 2)
            {
                // string.Concat turns a null item into an empty string, and pairs whose field name
                // is empty are skipped.
                string field = string.Concat(l[i]);
                string value = string.Concat(l[i + 1]);

                if (!string.IsNullOrEmpty(field))
                {
                    li.SetValue(field, value);
                }
            }

            SaveRecord(url, listName, li, callback);
        }

        public void SaveRecord(string url, string listName, GenericListItem li, Action<object> callback)
        {

            // An empty or missing ID means a new item, which is inserted; otherwise the item with
            // that ID is updated.
            string id = li.GetValue("ID");

            DataLoader loader = new DataLoader(url, listName);
            if (string.IsNullOrEmpty(id))
            {
                // The completion handler is attached before the request starts, so the result
                // cannot be missed. The callback receives the event arguments; with a null
                // callback the call still runs, just without notice.
                loader.InsertCompleted += ((s, e) =>
                {
                    if (callback != null)
                    {
                        callback(e);
                    }
                });

                loader.Insert(li);
            }
            else
            {
                loader.UpdateCompleted += ((s, e) =>
                {
                    if (callback != null)
                    {
                        callback(e);
                    }
                });
                loader.Update(li);
            }
        }

        public void DeleteRecord(string url, string listName, string id, Action<object> callback)
        {
            GenericListItem li = new GenericListItem();
            // Only the ID is set, since it is all the loader needs to identify the item to delete.
            li.SetValue("ID", id);

            DataLoader loader = new DataLoader(url, listName);
            loader.DeleteCompleted += ((s, e) =>
            {
                if (callback != null)
                {
                    callback(e);
                }
            });

            loader.Delete(li);
        }

        public void LoadRecord(string url, string listName, string id, Action<object> callback)
        {
            GenericListItem li = new GenericListItem();
            li.SetValue("ID", id);

            DataLoader loader = new DataLoader(url, listName);
            loader.LoadCompleted += ((s, e) =>
            {
                if (callback != null)
                {
                    callback(e);
                }
            });

            loader.LoadSingleRecord(id);
        }

        public void LoadRecords(string url, string listName, string fieldName, string op, string fieldValue, string queryType, IEnumerable fields, Action<object> callback)
        {
            // Uses no sort field and ascending order.
            LoadRecords(url, listName, fieldName, op, fieldValue, queryType, fields, "", true, callback);
        }

        public void LoadRecords(string url, string listName, string fieldName, string op, string fieldValue, string queryType, IEnumerable fields, string sortField, bool sortAsc, Action<object> callback)
        {
            DataLoader loader = new DataLoader(url, listName);
            loader.LoadCompleted += ((s, e) =>
            {
                if (callback != null)
                {
                    callback(e);
                }
            });

            // A null or empty operator falls back to Equals. The single criterion is then built
            // from the field, value, operator and queryType.
            string op1 = "Equals";
            if (!string.IsNullOrEmpty(op))
            {
                op1 = op;
            }

            List<SearchSpec> li = new List<SearchSpec>();
            SearchSpec ss = new SearchSpec()
            {
                FieldName = fieldName,
                FieldValue = fieldValue,
                Operator = op1,
                Type = queryType
            };
            li.Add(ss);

            List<string> lf = new List<string>();
            foreach (object o in fields)
            {
                // Null entries in fields are skipped; every other entry is passed as its ToString
                // text.
                if (o != null)
                {
                    lf.Add(o.ToString());
                }
            }

            loader.Load(li.ToArray(), lf.ToArray(), sortField, sortAsc);
        }

        public void LoadRecords(string url, string listName, IEnumerable<SearchSpec> specs, IEnumerable<string> fields, Action<object> callback)
        {
            // Uses no sort field, ascending order and no user data.
            LoadRecords(url, listName, specs, fields, "", true, callback, null);
        }

        public void LoadRecords(string url, string listName, IEnumerable<SearchSpec> specs, IEnumerable<string> fields, string sortField, bool sortAsc, Action<object> callback, object UserData)
        {
            DataLoader loader = new DataLoader(url, listName);
            loader.LoadCompleted += ((s, e) =>
            {
                if (callback != null)
                {
                    // UserData comes back on the result's Tag, so a caller can match a reply to
                    // its request. It is only set when a callback exists.
                    e.Tag = UserData;
                    callback(e);
                }
            });

            List<SearchSpec> li = new List<SearchSpec>();
            // specs and fields are copied into arrays before the request starts.
            li.AddRange(specs);

            List<string> lf = new List<string>();
            lf.AddRange(fields);

            loader.Load(li.ToArray(), lf.ToArray(), sortField, sortAsc);
        }

        public void ExecuteSQLQuery(string queryListUrl, string queryListName, string queryName,
            IEnumerable<FieldValue> parameters, Action<object> callback)
        {
            // The loader is created with an empty url and list name; the query's own list url and
            // name are passed to LoadSqlQuery instead.
            DataLoader loader = new DataLoader("", "");
            loader.LoadCompleted += ((s, e) =>
            {
                if (callback != null)
                {
                    callback(e);
                }
            });

            List<FieldValue> l = new List<FieldValue>();
            // A null parameters sequence becomes an empty array.
            if (parameters != null)
            {
                l.AddRange(parameters);
            }
            loader.LoadSqlQuery(queryListUrl, queryListName, queryName, l.ToArray());
        }

        public void ExecuteSQLQuery(string queryName, Action<object> callback)
        {
            // Uses the first query whose Name matches exactly. When none exists, the method
            // returns and the callback is never called.
            SQLQuery q1 = SQLQueries.FirstOrDefault(a => a.Name == queryName);
            if (q1 == null) return;

            // Working on a clone leaves the stored definition unchanged while its parameters are
            // evaluated; the clone is also kept on loader.Tag.
            SQLQuery q = q1.Clone();

            DataLoader loader = new DataLoader(q.Url, q.ListId);
            loader.Tag = q;

            loader.LoadCompleted += ((s, e) =>
            {
                if (callback != null)
                {
                    callback(e);
                }
            });

            List<FieldValue> parameters = new List<FieldValue>();
            foreach (SQLQueryParameter p in q.Parameters)
            {
                // Each parameter value passes through FixFormula, so a value such as "{Qty}" sends
                // that control's current value.
                FieldValue v = new FieldValue()
                {
                    Name = p.Name,
                    Value = FixFormula(p.Value)
                };
                parameters.Add(v);
            }

            // q.ListId is given as the list name, and q.Query goes into LoadSqlQuery's query name
            // argument.
            loader.LoadSqlQuery(q.Url, q.ListId, q.Query, parameters.ToArray());
        }

        public void CallWebService(string wsName, Action<object> callback)
        {
            // Finds the call by exact Name and returns silently when none exists, as
            // ExecuteSQLQuery does; the stored definition is then cloned before use.
            WebServiceCall q1 = WebServiceCalls.FirstOrDefault(a => a.Name == wsName);
            if (q1 == null) return;

            WebServiceCall q = q1.Clone();

            WebServiceRequest loader = new WebServiceRequest(q);
            loader.CallCompleted += ((s, e) =>
            {
                if (callback != null)
                {
                    callback(e);
                }
            });

            loader.Load(this);
        }


        public void SendEmail(string to, string subject, string body)
        {
            SendEmail(to, subject, body, null);
        }

        public void SendEmail(string to, string subject, string body, Action<object> callback)
        {
        }

        public void ReloadValue(string controlName)
        {
            // Without a parent form or its data item there is nothing to reload from, so the call
            // does nothing.
            if (ParentForm == null || ParentForm.DataItem == null) return;

            IFormControl c = GetControl(controlName);
            // Controls not bound to a target field are left alone. Otherwise the control takes the
            // stored value of that field, replacing whatever value it currently holds.
            if (c != null && !string.IsNullOrEmpty(c.TargetFieldName))
            {
                c.SetValue(ParentForm.DataItem.GetValue(c.TargetFieldName));
            }
        }

        public void SetDataItemValue(string fieldName, string value)
        {
            if (ParentForm != null)
            {
                ParentForm.DataItem.SetValue(fieldName, value);
            }
        }

        public string GetDataItemValue(string fieldName)
        {
            if (ParentForm != null)
            {
                return ParentForm.DataItem.GetValue(fieldName);
            }

            // Without a parent form the result is an empty string, not null.
            return "";
        }

        public string RequestValue(string key)
        {
            return Utils.RequestValue(key);
        }

        public void Log(string msg)
        {
            Logger.Log(msg);
        }

        public void SetGlobalVariable(string varName, object varValue)
        {
        }
    }
}
